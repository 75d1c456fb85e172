Imports aspirateur.viewerdirect3d

''' <summary>
''' Runs of the chart on the vacuum: Simuler, Dialog1's Marche, the viewer and Form1's evaluation.
''' </summary>
Public Class Simulation

    ''' <summary>
    ''' Reads the named value from the viewer Vue through Champ, so a test can compare the vacuum's
    ''' coordinates ("aspix", "aspiy", "aspiz") or the manual zoom ("zoommanu") as a Single.
    ''' </summary>
    Private Shared Function Position(ByVal nom As String) As Single
        Return Champ(Vue, nom)
    End Function

    <Fact>
    Public Sub Le_grafcet_pilote_l_aspirateur()
        ' The test code is laid out so that each yielded condition marks a point the run must
        ' reach, and the asserts after it check the state at that point.
        Lancer(Sub()
                   ' Judging by the asserts, this builds a two-step loop: step 1 drives
                   ' "Avance_ligne" until "Mur_devant", and step 2 drives "Rotation+90°" until
                   ' "Rotation_finie" leads back to step 1.
                   Boucle("Avance_ligne", "Mur_devant", "Rotation+90°", "Rotation_finie")
                   Dim sorties As New List(Of String), capteurs As New List(Of String)
                   ' Every text the output and sensor labels take is recorded, so the order of
                   ' events can be checked even after the labels have moved on.
                   AddHandler Fenetre.Label4.TextChanged, Sub() sorties.Add(Fenetre.Label4.Text)
                   AddHandler Fenetre.Label5.TextChanged, Sub() capteurs.Add(Fenetre.Label5.Text)
                   Simuler(Iterator Function() As IEnumerable(Of Func(Of Boolean))
                               Assert.Equal(1, Fenetre.derniereetape)
                               Assert.Equal("Avance_ligne", Fenetre.Label4.Text)
                               Assert.Equal("Marche", Fenetre.Label6.Text)
                               Assert.False(Panneau.ComboBox1.Visible)
                               Assert.False(Panneau.ControlBox)
                               Assert.Equal("visio", Panneau.Tag)
                               Yield Function() sorties.Contains("Rotation+90°")
                               ' The vacuum stopped at x = 0.94, the same stop the
                               ' rectangular-room case below expects at the front wall.
                               Assert.Equal(0.94F, Position("aspix"))
                               Yield Function() Fenetre.derniereetape = 1 And Fenetre.Label4.Text = "Avance_ligne"
                               ' Exactly two sensor texts were shown, in this order; a repeated or
                               ' extra sensor text would fail here.
                               Assert.Equal({"Mur_devant", "Rotation_effectuée"}, capteurs)
                               Assert.Equal("Rotation_finie", Fenetre.Label9.Text)
                               ' the vacuum turned a quarter and now follows the wall on z
                               Yield Function() Position("aspiz") > 0.2
                               ' x is still 0.94 while z grows, so after the turn the motion is
                               ' along z alone.
                               Assert.Equal(0.94F, Position("aspix"))
                           End Function())
               End Sub)
    End Sub

    ''' <summary>
    ''' Each row gives a room, the sensor expected to fire, and where the vacuum must end; the
    ''' platform is the only row with y = -1.5.
    ''' </summary>
    <Theory>
    <InlineData("Pièce rectangulaire", "Mur_devant", 0.94F, 0.0F)>
    <InlineData("Pièce en L", "Mur_devant", 0.14F, 0.0F)>
    <InlineData("Pièce avec escalier", "Détection_dénivelé", 0.94F, 0.0F)>
    <InlineData("Plateforme", "Détection_dénivelé", 1.18F, -1.5F)>
    Public Sub Chaque_piece_arrete_ou_fait_tomber_l_aspirateur(ByVal piece As String, ByVal capteur As String, ByVal x As Single, ByVal y As Single)
        Lancer(Sub()
                   ' A double-click on the chart followed by choosing "Avance_ligne" in the action
                   ' dialog gives the chart its only action.
                   DoubleClic(250, 150)
                   Choisir(DialogueAction, "Avance_ligne")
                   Simuler(Iterator Function() As IEnumerable(Of Func(Of Boolean))
                               ' x is compared within 0.001 because it is a computed Single, while
                               ' y is compared exactly; And evaluates both sides.
                               Yield Function() Math.Abs(Position("aspix") - x) < 0.001 And Position("aspiy") = y
                               ' An always-true condition lets one more round pass before the
                               ' checks, so the sensor label has been updated when it is read.
                               Yield Function() True
                               Assert.Equal(capteur, Fenetre.Label5.Text)
                               Assert.Equal(x, Position("aspix"), 3)
                           End Function(), piece)
               End Sub)
    End Sub

    <Fact>
    Public Sub Murs_lateraux_puis_leur_fin()
        Lancer(Sub()
                   Simuler(Iterator Function() As IEnumerable(Of Func(Of Boolean))
                               ' Fifty presses of z bring the vacuum alongside the left wall. A
                               ' few w presses clear that sensor (shown with a leading "/"), and
                               ' many more reach the right wall.
                               For i = 1 To 50
                                   Touche("z"c)
                               Next
                               Yield Function() Fenetre.Label5.Text = "Mur_à_gauche"
                               For i = 1 To 5
                                   Touche("w"c)
                               Next
                               Yield Function() Fenetre.Label5.Text = "/Mur_à_gauche"
                               For i = 1 To 100
                                   Touche("w"c)
                               Next
                               Yield Function() Fenetre.Label5.Text = "Mur_à_droite"
                           End Function())
               End Sub)
    End Sub

    <Fact>
    Public Sub Les_attentes_franchissent_apres_leur_duree()
        Lancer(Sub()
                   ' Both steps have no action; only the waits of 0.5 s and 1.5 s move the chart
                   ' between them.
                   Boucle("", "Attente_0,5s", "", "Attente_1,5s")
                   Dim debut As Date
                   Simuler(Iterator Function() As IEnumerable(Of Func(Of Boolean))
                               debut = Now
                               Yield Function() Fenetre.derniereetape = 2
                               ' The range leaves room around the 0.5 s wait, because the step
                               ' change is only seen when the chart is next checked.
                               Assert.InRange((Now - debut).TotalSeconds, 0.4, 1.2)
                               debut = Now
                               Yield Function() Fenetre.derniereetape = 1
                               Assert.InRange((Now - debut).TotalSeconds, 1.3, 2.4)
                           End Function())
               End Sub)
    End Sub

    <Fact>
    Public Sub Les_entrees_M_franchissent_M2_puis_non_M2()
        Lancer(Sub()
                   Boucle("", "M2", "", "/M2")
                   Simuler(Iterator Function() As IEnumerable(Of Func(Of Boolean))
                               Yield Function() Fenetre.derniereetape = 1
                               ' Button4 lights M3, which no transition uses, so the chart stays
                               ' at step 1.
                               Panneau.Button4.PerformClick()
                               Assert.Equal("M3", Fenetre.Label7.Text)
                               Assert.Equal(1, Fenetre.derniereetape)
                               Panneau.Button3.PerformClick()
                               Assert.Equal("M2", Fenetre.Label7.Text)
                               Assert.Equal(2, Fenetre.derniereetape)
                               ' Lighting M2 greys Button4 again, so only one M input is shown lit
                               ' at a time.
                               Assert.Equal(Color.Gray, Panneau.Button4.BackColor)
                               Assert.NotEqual(Color.Gray, Panneau.Button3.BackColor)
                               ' A second click on Button3 turns M2 off ("=0"), which makes "/M2"
                               ' true and sends the chart back to step 1.
                               Panneau.Button3.PerformClick()
                               Assert.Equal("=0", Fenetre.Label7.Text)
                               Assert.Equal(1, Fenetre.derniereetape)
                               Assert.Equal(Color.Gray, Panneau.Button3.BackColor)
                           End Function())
               End Sub)
    End Sub

    <Fact>
    Public Sub Touches_et_souris_de_la_visionneuse()
        Lancer(Sub()
                   Simuler(Iterator Function() As IEnumerable(Of Func(Of Boolean))
                               ' The viewer is kept in a local so it can still be checked after
                               ' Escape has closed it.
                               Dim frame As visionneuse = Vue
                               For Each c In "sssqzzzw"
                                   Touche(c)
                               Next
                               Assert.Equal(0.04F, Position("aspix"), 4)
                               Assert.Equal(0.04F, Position("aspiz"), 4)
                               ' The values fit Z scaling the zoom by 1.05 and W dividing it by
                               ' 1.05: -2.1 / 1.05 / 1.05 = -2.0 / 1.05 ≈ -1.905.
                               Touche("Z"c)
                               Assert.Equal(-2.1F, Position("zoommanu"), 4)
                               Touche("W"c)
                               Touche("W"c)
                               Assert.Equal(-2.0F / 1.05F, Position("zoommanu"), 4)
                               Souris(frame, "MouseDown", 100, 100)
                               Souris(frame, "MouseMove", 100, 250)
                               Souris(frame, "MouseUp", 100, 250)
                               Souris(frame, "MouseMove", 100, 400)
                               ' Only the drag made with the button down moved the zoom, by 0.1 in
                               ' total; the move after MouseUp left it unchanged.
                               Assert.Equal(-2.0F / 1.05F - 0.1F, Position("zoommanu"), 4)
                               Touche(ChrW(Keys.Escape))
                               Assert.True(frame.IsDisposed)
                               ' closed, not only disposed: FormClosed has ended the run
                               Assert.Equal("", Panneau.Tag)
                           End Function())
               End Sub)
    End Sub

    <Fact>
    Public Sub Fermer_la_visionneuse_remet_tout_a_zero()
        Lancer(Sub()
                   DoubleClic(250, 150)
                   Choisir(DialogueAction, "Avance_ligne")
                   Simuler(Iterator Function() As IEnumerable(Of Func(Of Boolean))
                               ' Button2 lights M1 and the chart is at step 1 before the run
                               ' reaches the front wall.
                               Panneau.Button2.PerformClick()
                               Assert.Equal("M1", Fenetre.Label7.Text)
                               Assert.Equal(1, Fenetre.derniereetape)
                               Yield Function() Fenetre.Label5.Text = "Mur_devant"
                           End Function())
                   ' Once Simuler has returned, every label, the timer, the step number and the
                   ' panel must be back at their resting values.
                   Assert.Equal("=0", Fenetre.Label5.Text)
                   Assert.Equal("Aucune_action", Fenetre.Label4.Text)
                   Assert.Equal("/Marche", Fenetre.Label6.Text)
                   Assert.Equal("=0", Fenetre.Label7.Text)
                   Assert.Equal(0, Fenetre.derniereetape)
                   Assert.False(Fenetre.Timer1.Enabled)
                   Assert.False(Panneau.Visible)
                   Assert.Equal("", Panneau.Tag)
                   Assert.True(Panneau.ControlBox)
                   For Each b In {Panneau.Button1, Panneau.Button2}
                       Assert.Equal(Color.Gray, b.BackColor)
                   Next
                   ' During a run ComboBox1 stays hidden; Button6 shows it again.
                   Fenetre.Button6.PerformClick()
                   Assert.True(Panneau.ComboBox1.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub Une_erreur_arrete_la_simulation()
        Lancer(Sub()
                   ' as an edited file can leave it: a link out of step 10 to no step
                   GetType(Form1).GetField("nbreliaison", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(Fenetre, 2.0F)
                   Liaisons(2) = New liaison With {.bloc1 = 1, .bloc2 = -1, .texte = "=1"}
                   Simuler(Iterator Function() As IEnumerable(Of Func(Of Boolean))
                               Yield Function() Messages.Count > 0
                               ' Once the error has been reported, no viewer is left open.
                               Assert.Empty(Application.OpenForms.OfType(Of visionneuse))
                           End Function())
                   Assert.NotEmpty(Messages)
                   ' However many messages came, each carries the same text.
                   Assert.All(Messages, Sub(m) Assert.Equal("Erreur de programmation du Grafcet", m))
                   Assert.False(Fenetre.Timer1.Enabled)
                   ' The run is stopped as if Marche had been released: the timer is off and no
                   ' step is active.
                   Assert.Equal("/Marche", Fenetre.Label6.Text)
                   Assert.Equal(0, Fenetre.derniereetape)
               End Sub)
    End Sub
End Class
