Imports System.IO

''' <summary>
''' Saving (Button5) and opening (Button4) a chart as an INI-style .isi file.
''' </summary>
Public Class Fichiers

    Private Shared Function Dossier() As String
        ' Each call makes a new, empty folder; the GUID in "N" form, 32 hex digits, keeps one
        ' test's files apart from another's.
        Dim chemin As String = Path.Combine(Path.GetTempPath(), "aspirateur-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(chemin)
        Return chemin
    End Function

    ''' <summary>Every step and link of the chart, as text.</summary>
    Private Shared Function Grafcet() As String()
        Dim lignes As New List(Of String)
        ' Steps are read from index 0 up to nbreetape inclusive and links from index 1, so the
        ' lines hold nbreetape + 1 steps followed by the links.
        For i = 0 To CInt(Champ(Fenetre, "nbreetape"))
            lignes.Add(String.Join(" ", Etapes(i).x, Etapes(i).y, Etapes(i).texte))
        Next
        For i = 1 To CInt(Champ(Fenetre, "nbreliaison"))
            lignes.Add(String.Join(" ", Liaisons(i).bloc1, Liaisons(i).bloc2, Liaisons(i).texte))
        Next
        Return lignes.ToArray()
    End Function

    <Fact>
    Public Sub Enregistrer_puis_ouvrir_rend_le_meme_grafcet()
        Lancer(Sub()
                   Boucle("Avance_ligne", "Détection_dénivelé", "Rotation+90°", "/Détection_dénivelé")
                   Fenetre.Button1.PerformClick()
                   Clic(400, 240)
                   Fenetre.Button2.PerformClick()
                   Clic(250, 240)
                   Clic(400, 240)
                   DoubleClic(Liaisons(4).x, Liaisons(4).y)
                   Choisir(DialogueCondition, "Rotation_effectuée")
                   Fenetre.Button3.PerformClick()
                   Clic(400, 240)
                   Dim avant = Grafcet()
                   Assert.Equal("-200 0 enleve", avant(3))
                   Assert.Equal("-1 -1 Rotation_effectuée", avant(7))
                   Dim fichier = Path.Combine(Dossier(), "essai.isi")
                   Repondre(Sub() Fenetre.Button5.PerformClick(), fichier)
                   ' The deleted step still counts in nbreetape.
                   Assert.Contains("nbreetape=3", File.ReadAllLines(fichier))

                   Fenetre.Button7.PerformClick()
                   Assert.NotEqual(avant, Grafcet())
                   Repondre(Sub() Fenetre.Button4.PerformClick(), fichier)
                   ' Opening the file restores the chart line for line, including the deleted step
                   ' and the cut link.
                   Assert.Equal(avant, Grafcet())
               End Sub)
    End Sub

    <Fact>
    Public Sub Enregistrer_annule_ecrit_sans_titre()
        ' The cancelled save writes "sans titre.isi" into the current directory, so the test moves
        ' to a fresh folder and goes back in Finally.
        Dim ici = Environment.CurrentDirectory
        Try
            Environment.CurrentDirectory = Dossier()
            Lancer(Sub()
                       DoubleClic(250, 150)
                       Choisir(DialogueAction, "Spirale-")
                       Repondre(Sub() Fenetre.Button5.PerformClick())
                   End Sub)
            ' Keys carry the index after the name: bloc11 is bloc1 of link 1 and bloc21 is bloc2
            ' of link 1.
            Assert.Equal({"[tailles]", "nbreetape=1", "nbreliaison=1", "[etapes]", "texte0=", "x0=250", "y0=60",
                          "texte1=Spirale-", "x1=250", "y1=150", "[transitions]", "texte1=Marche", "bloc11=0", "bloc21=1"},
                         File.ReadAllLines("sans titre.isi"))
        Finally
            Environment.CurrentDirectory = ici
        End Try
    End Sub

    <Fact>
    Public Sub Enregistrer_dans_un_dossier_absent_previent()
        Lancer(Sub()
                   ' The folder "absent" is never created, so the save fails: no file is written
                   ' and a single message names the path.
                   Dim fichier = Path.Combine(Dossier(), "absent", "essai.isi")
                   Repondre(Sub() Fenetre.Button5.PerformClick(), fichier)
                   Assert.False(File.Exists(fichier))
                   Assert.Equal("Erreur d'enregistrement du fichier " & fichier, Assert.Single(Messages))
               End Sub)
    End Sub

    <Fact>
    Public Sub Ouvrir_des_textes_avec_espace_ou_trop_longs()
        Lancer(Sub()
                   Dim fichier = Path.Combine(Dossier(), "long.isi")
                   ' The file leaves out the lines of step 0. The step text with a space has to
                   ' come back whole.
                   File.WriteAllLines(fichier, {"[tailles]", "nbreetape=2", "nbreliaison=2", "[etapes]",
                                                "texte1=Avance lente", "x1=250", "y1=150", "texte2=Avance_puis_recul", "x2=250", "y2=250",
                                                "[transitions]", "texte1=Marche", "bloc11=0", "bloc21=1",
                                                "texte2=Attente_de_la_fin_de_la_course", "bloc12=1", "bloc22=2"})
                   Repondre(Sub() Fenetre.Button4.PerformClick(), fichier)
                   Assert.Equal("Avance lente", Etapes(1).texte)
                   ' cut at the size of the buffers: 14 characters for a step, 29 for a transition
                   Assert.Equal("Avance_puis_re", Etapes(2).texte)
                   Assert.Equal("Attente_de_la_fin_de_la_cours", Liaisons(2).texte)
                   Assert.Equal({1, 2}, {Liaisons(2).bloc1, Liaisons(2).bloc2})
               End Sub)
    End Sub

    <Fact>
    Public Sub Ouvrir_sans_nombre_d_etapes_ne_change_rien()
        Lancer(Sub()
                   Fenetre.Button1.PerformClick()
                   Clic(400, 240)
                   Dim avant = Grafcet()
                   Dim fichier = Path.Combine(Dossier(), "vide.isi")
                   ' The file has no nbreetape key, so opening it must leave the chart as it was.
                   File.WriteAllText(fichier, "[tailles]" & vbCrLf & "nbreliaison=1" & vbCrLf & "[etapes]" & vbCrLf & "x0=10" & vbCrLf)
                   Repondre(Sub() Fenetre.Button4.PerformClick(), fichier)
                   Assert.Equal(avant, Grafcet())
                   ' Cancelling the open dialog also leaves the chart unchanged.
                   Repondre(Sub() Fenetre.Button4.PerformClick())
                   Assert.Equal(avant, Grafcet())
               End Sub)
    End Sub
End Class
