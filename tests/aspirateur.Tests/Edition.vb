''' <summary>
''' Editing the chart in Form1: start, place, link, move, delete, new.
''' </summary>
Public Class Edition

    <Fact>
    Public Sub Demarrage_affiche_le_grafcet_de_base()
        Lancer(Sub()
                   Assert.Equal("Programmation", Fenetre.Text)
                   ' nbreetape holds the highest step index, not the count: steps 0 and 10 give 1.
                   Assert.Equal(1.0F, Champ(Fenetre, "nbreetape"))
                   Assert.Equal(1.0F, Champ(Fenetre, "nbreliaison"))
                   ' Step index i is drawn as step i × 10, so index 1 is step 10.
                   Assert.Equal(New PointF(250, 60), New PointF(Etapes(0).x, Etapes(0).y))
                   Assert.Equal(New PointF(250, 150), New PointF(Etapes(1).x, Etapes(1).y))
                   Dim marche = Liaisons(1)
                   ' listeliaison is used from index 1; link 1 goes from step index 0 to step
                   ' index 1.
                   Assert.Equal({0, 1}, {marche.bloc1, marche.bloc2})
                   Assert.Equal("Marche", marche.texte)
                   ' majgraph has drawn the transition mark above step 10
                   Assert.Equal(New PointF(250, 120), New PointF(marche.x, marche.y))
                   ' step 0 is a double square: its inner square, 15 px from its centre
                   Using image As New Bitmap(60, 1)
                       Using g = Graphics.FromImage(image)
                           ' This copies one 60-pixel screen row from canvas x = 220, y = 60, so
                           ' column k is canvas x = 220 + k. Column 15 is x = 235, the inner
                           ' square; column 10 is x = 230, the outer square; column 12 is x = 232,
                           ' the white gap between them.
                           g.CopyFromScreen(Fenetre.PointToScreen(New Point(220, 60)), Point.Empty, image.Size)
                       End Using
                       Assert.Equal(Color.Black.ToArgb(), image.GetPixel(15, 0).ToArgb())
                       Assert.Equal(Color.Black.ToArgb(), image.GetPixel(10, 0).ToArgb())
                       Assert.Equal(Color.White.ToArgb(), image.GetPixel(12, 0).ToArgb())
                   End Using
                   Assert.Equal("Demarrage", Fenetre.Label1.Text)
                   ' Any move over the canvas replaces the start text with the idle prompt.
                   Souris(Fenetre, "MouseMove", 400, 400)
                   Assert.Equal("Attente de commande", Fenetre.Label1.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub Etape_posee_au_clic_sur_la_grille_de_5_px_et_jamais_sur_une_autre()
        Lancer(Sub()
                   Souris(Fenetre, "MouseMove", 400, 400)
                   Fenetre.Button1.PerformClick()
                   ' The click at (403, 312) snaps to the 5 px grid at (400, 310), and the new
                   ' step gets index 2, which is step 20.
                   Clic(403, 312)
                   Assert.Equal(2.0F, Champ(Fenetre, "nbreetape"))
                   Assert.Equal(New PointF(400, 310), New PointF(Etapes(2).x, Etapes(2).y))
                   Assert.Equal("", Etapes(2).texte)
                   Assert.Equal("Attente de commande", Fenetre.Label1.Text)

                   Fenetre.Button1.PerformClick()
                   ' (405, 300) lies 5 px and 10 px from step 20, so the placement is refused with
                   ' one message box, and nbreetape stays 2.
                   Repondre(Sub() Clic(405, 300))
                   Assert.Equal(2.0F, Champ(Fenetre, "nbreetape"))
                   Assert.Contains("commande interdite", Assert.Single(Messages))
               End Sub)
    End Sub

    <Fact>
    Public Sub Liaison_entre_deux_etapes_differentes()
        Lancer(Sub()
                   Fenetre.Button1.PerformClick()
                   Clic(400, 250)
                   Fenetre.Button2.PerformClick()
                   Clic(250, 150)
                   ' A second click on the same step is not taken as the end of the link: the
                   ' count stays 1 and the prompt still asks for another step.
                   Clic(250, 150)
                   Assert.Equal(1.0F, Champ(Fenetre, "nbreliaison"))
                   Assert.Equal("Cliquer sur un second bloc étape pour la liaison", Fenetre.Label1.Text)
                   Clic(400, 250)
                   Assert.Equal(2.0F, Champ(Fenetre, "nbreliaison"))
                   Dim nouvelle = Liaisons(2)
                   Assert.Equal({1, 2}, {nouvelle.bloc1, nouvelle.bloc2})
                   ' A new link starts with the condition "=1".
                   Assert.Equal("=1", nouvelle.texte)
                   ' majgraph's route puts the mark above step 20, its only link in
                   Assert.Equal(New PointF(400, 220), New PointF(nouvelle.x, nouvelle.y))
                   Assert.Equal("Attente de commande", Fenetre.Label1.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub Etape_deplacee_en_la_glissant()
        Lancer(Sub()
                   Souris(Fenetre, "MouseMove", 250, 150)
                   ' A button press over step 10 starts a drag.
                   Souris(Fenetre, "MouseDown", 250, 150)
                   Assert.Equal("Glisser pour déposer ce bloc", Fenetre.Label1.Text)
                   Souris(Fenetre, "MouseMove", 300, 280)
                   Souris(Fenetre, "MouseMove", 333, 402)
                   Souris(Fenetre, "MouseUp", 333, 402)
                   ' Released at (333, 402), the step lands on the grid at (330, 400).
                   Assert.Equal(New PointF(330, 400), New PointF(Etapes(1).x, Etapes(1).y))
                   Assert.Equal("Attente de commande", Fenetre.Label1.Text)
                   ' Once the button is up, moving the mouse no longer moves the step.
                   Souris(Fenetre, "MouseMove", 100, 100)
                   Assert.Equal(New PointF(330, 400), New PointF(Etapes(1).x, Etapes(1).y))
                   ' each redraw of a long drag releases what it drew with
                   Souris(Fenetre, "MouseDown", 330, 400)
                   Dim avant = Process.GetCurrentProcess().WorkingSet64
                   For i = 1 To 300
                       Souris(Fenetre, "MouseMove", 330, 400)
                   Next
                   Souris(Fenetre, "MouseUp", 330, 400)
                   ' Over 300 redraws the working set may grow by at most 30 << 20 bytes, which is
                   ' 30 MiB.
                   Assert.InRange(Process.GetCurrentProcess().WorkingSet64 - avant, Long.MinValue, 30 << 20)
               End Sub)
    End Sub

    <Fact>
    Public Sub Effacer_une_etape_avec_ses_liaisons_ou_une_transition()
        Lancer(Sub()
                   Fenetre.Button1.PerformClick()
                   Clic(250, 250)
                   Fenetre.Button1.PerformClick()
                   Clic(250, 350)
                   ' This builds links 2, 3 and 4: 10 → 20, 20 → 30 and 30 → 10, which brings
                   ' nbreliaison to 4.
                   For Each paire In {({150, 250}), ({250, 350}), ({350, 150})}
                       Fenetre.Button2.PerformClick()
                       Clic(250, paire(0))
                       Clic(250, paire(1))
                   Next
                   Assert.Equal(4.0F, Champ(Fenetre, "nbreliaison"))

                   Fenetre.Button3.PerformClick()
                   Clic(250, 250)
                   ' The deleted step keeps its slot, so the other indices stay valid. It is moved
                   ' to x = -200 and marked "enleve", and both of its links get -1 at both ends.
                   Assert.Equal(-200.0F, Etapes(2).x)
                   Assert.Equal("enleve", Etapes(2).texte)
                   Assert.Equal({-1, -1}, {Liaisons(2).bloc1, Liaisons(2).bloc2})
                   Assert.Equal({-1, -1}, {Liaisons(3).bloc1, Liaisons(3).bloc2})
                   ' Link 4, from step 30 to step 10, does not touch step 20 and keeps its ends.
                   Assert.Equal({3, 1}, {Liaisons(4).bloc1, Liaisons(4).bloc2})

                   Fenetre.Button3.PerformClick()
                   ' A click on a transition's mark deletes that link alone.
                   Clic(Liaisons(4).x, Liaisons(4).y)
                   Assert.Equal({-1, -1}, {Liaisons(4).bloc1, Liaisons(4).bloc2})
                   Assert.Equal("Attente de commande", Fenetre.Label1.Text)

                   Repondre(Sub()
                                For Each y In {60, 150}
                                    Fenetre.Button3.PerformClick()
                                    Clic(250, y)
                                Next
                                Fenetre.Button3.PerformClick()
                                Clic(250, 120)
                            End Sub)
                   ' Step 0, step 10 and the first transition each refuse deletion with one
                   ' message, in that order, and stay as they were.
                   Assert.Equal({"L'étape 0 ne peut être effacée.", "L'étape 10 ne peut être effacée.", "Il est interdit de supprimer cette première transition"}, Messages)
                   Assert.Equal(New PointF(250, 60), New PointF(Etapes(0).x, Etapes(0).y))
                   Assert.Equal(New PointF(250, 150), New PointF(Etapes(1).x, Etapes(1).y))
                   Assert.Equal({0, 1}, {Liaisons(1).bloc1, Liaisons(1).bloc2})
               End Sub)
    End Sub

    <Fact>
    Public Sub Nouveau_remet_le_grafcet_de_base()
        Lancer(Sub()
                   Fenetre.Button1.PerformClick()
                   Clic(400, 300)
                   Fenetre.Button2.PerformClick()
                   Clic(250, 150)
                   Clic(400, 300)
                   ' Step 0 is dragged away first, so the check below shows that New puts it back.
                   Souris(Fenetre, "MouseDown", 250, 60)
                   Souris(Fenetre, "MouseMove", 100, 100)
                   Souris(Fenetre, "MouseUp", 100, 100)
                   Fenetre.Button7.PerformClick()
                   Assert.Equal(1.0F, Champ(Fenetre, "nbreetape"))
                   Assert.Equal(1.0F, Champ(Fenetre, "nbreliaison"))
                   Assert.Equal(New PointF(250, 60), New PointF(Etapes(0).x, Etapes(0).y))
                   ' New also sets derniereetape back to 0.
                   Assert.Equal(0, Fenetre.derniereetape)
               End Sub)
    End Sub
End Class
