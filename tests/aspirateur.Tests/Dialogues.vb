''' <summary>
''' Dialog2 and Dialog3, opened by a double-click on a step or on a transition mark.
''' </summary>
Public Class Dialogues

    <Fact>
    Public Sub Action_d_une_etape_choisie_dans_Dialog2()
        Lancer(Sub()
                   ' Step 10 is step index 1, so Dialog2's Label2 shows 1 × 10 = "10".
                   DoubleClic(250, 150)
                   Assert.Equal("10", DialogueAction.Label2.Text)
                   Choisir(DialogueAction, "Avance_ligne")
                   Assert.False(DialogueAction.Visible)
                   Assert.Equal("Avance_ligne", Etapes(1).texte)
                   ' The test expects Form1.Tag to be cleared once the chosen action has been
                   ' applied to the step.
                   Assert.Equal("", Fenetre.Tag)

                   DoubleClic(250, 150)
                   Assert.Equal("Avance_ligne", DialogueAction.Label3.Text)
                   ' Picking the empty item clears the step's action.
                   Choisir(DialogueAction, "")
                   Assert.Equal("", Etapes(1).texte)
               End Sub)
    End Sub

    <Fact>
    Public Sub Condition_d_une_transition_choisie_dans_Dialog3()
        Lancer(Sub()
                   ' The mark of link 1 sits above step 10 at (250, 120), and its label joins step
                   ' 0 and step 10 as "0 / 10".
                   DoubleClic(250, 120)
                   Assert.Equal("0 / 10", DialogueCondition.Label2.Text)
                   Assert.Equal("Marche", DialogueCondition.Label3.Text)
                   Choisir(DialogueCondition, "Mur_devant")
                   Assert.False(DialogueCondition.Visible)
                   Assert.Equal("Mur_devant", Liaisons(1).texte)
               End Sub)
    End Sub

    <Fact>
    Public Sub Annuler_ne_change_rien()
        Lancer(Sub()
                   DoubleClic(250, 150)
                   ' Cancel only hides the dialog and leaves Form1.Tag unset, so the chosen item
                   ' never reaches the chart.
                   Choisir(DialogueAction, "Spirale+", valider:=False)
                   DoubleClic(250, 120)
                   Choisir(DialogueCondition, "M3", valider:=False)
                   ' A redraw and the pending messages run before the checks, so a change made on
                   ' redraw would show up here.
                   Fenetre.Refresh()
                   Application.DoEvents()
                   Assert.Equal("", Etapes(1).texte)
                   Assert.Equal("Marche", Liaisons(1).texte)
               End Sub)
    End Sub
End Class
