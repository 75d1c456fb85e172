''' <summary>
''' Dialog2 and Dialog3, opened by a double-click on a step or on a transition mark.
''' </summary>
Public Class Dialogues

    <Fact>
    Public Sub Action_d_une_etape_choisie_dans_Dialog2()
        Lancer(Sub()
                   DoubleClic(250, 150)
                   Assert.Equal("10", Action.Label2.Text)
                   Choisir(Action, "Avance_ligne")
                   Assert.False(Action.Visible)
                   Assert.Equal("Avance_ligne", Etapes(1).texte)
                   Assert.Equal("", Fenetre.Tag)

                   DoubleClic(250, 150)
                   Assert.Equal("Avance_ligne", Action.Label3.Text)
                   Choisir(Action, "")
                   Assert.Equal("", Etapes(1).texte)
               End Sub)
    End Sub

    <Fact>
    Public Sub Condition_d_une_transition_choisie_dans_Dialog3()
        Lancer(Sub()
                   DoubleClic(250, 120)
                   Assert.Equal("0 / 10", Condition.Label2.Text)
                   Assert.Equal("Marche", Condition.Label3.Text)
                   Choisir(Condition, "Mur_devant")
                   Assert.False(Condition.Visible)
                   Assert.Equal("Mur_devant", Liaisons(1).texte)
               End Sub)
    End Sub

    <Fact>
    Public Sub Annuler_ne_change_rien()
        Lancer(Sub()
                   DoubleClic(250, 150)
                   Choisir(Action, "Spirale+", valider:=False)
                   DoubleClic(250, 120)
                   Choisir(Condition, "M3", valider:=False)
                   Fenetre.Refresh()
                   Application.DoEvents()
                   Assert.Equal("", Etapes(1).texte)
                   Assert.Equal("Marche", Liaisons(1).texte)
               End Sub)
    End Sub
End Class
