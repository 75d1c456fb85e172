Imports System.Reflection
Imports System.Threading
Imports aspirateur
Imports aspirateur.viewerdirect3d

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program as a user does, through the default instances of its forms: buttons, the
''' mouse handlers with canvas coordinates, the list boxes of the dialogs, and modal boxes answered
''' from a timer. Each test runs on a thread of its own, and so gets new default instances.
''' </summary>
Module Programme
    Const Cache As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Texts of the message boxes answered so far.</summary>
    Public Messages As New List(Of String)

    Public ReadOnly Property Fenetre As Form1
        Get
            Return Global.aspirateur.My.MyProject.Forms.Form1
        End Get
    End Property

    Public ReadOnly Property Panneau As Dialog1
        Get
            Return Global.aspirateur.My.MyProject.Forms.Dialog1
        End Get
    End Property

    Public ReadOnly Property DialogueAction As Dialog2
        Get
            Return Global.aspirateur.My.MyProject.Forms.Dialog2
        End Get
    End Property

    Public ReadOnly Property DialogueCondition As Dialog3
        Get
            Return Global.aspirateur.My.MyProject.Forms.Dialog3
        End Get
    End Property

    Public ReadOnly Property Vue As visionneuse
        Get
            Return Global.aspirateur.My.MyProject.Forms.visionneuse
        End Get
    End Property

    ''' <summary>
    ''' Opens Form1 on a new thread, with the pointer off the screen so that only the test's mouse
    ''' events reach it, runs corps there, then closes every window.
    ''' </summary>
    Sub Lancer(ByVal corps As Action)
        Dim erreur As Exception = Nothing
        Dim fil As New Thread(Sub()
                                  Try
                                      Messages.Clear()
                                      Cursor.Position = New Point(4000, 4000)
                                      Fenetre.Show()
                                      Application.DoEvents()
                                      corps()
                                  Catch ex As Exception
                                      erreur = ex
                                  Finally
                                      For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                          f.Dispose()
                                      Next
                                  End Try
                              End Sub)
        fil.SetApartmentState(ApartmentState.STA)
        fil.Start()
        fil.Join()
        If erreur IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(erreur).Throw()
    End Sub

    Function Champ(ByVal objet As Object, ByVal nom As String) As Object
        Return objet.GetType().GetField(nom, Cache).GetValue(objet)
    End Function

    Function Etapes() As etapetrans()
        Return Champ(Fenetre, "listeetapetrans")
    End Function

    Function Liaisons() As liaison()
        Return Champ(Fenetre, "listeliaison")
    End Function

    Sub Souris(ByVal cible As Control, ByVal evenement As String, ByVal x As Integer, ByVal y As Integer, Optional ByVal clics As Integer = 1)
        GetType(Control).GetMethod("On" & evenement, Cache).Invoke(cible, New Object() {New MouseEventArgs(MouseButtons.Left, clics, x, y, 0)})
        Application.DoEvents()
    End Sub

    Sub Clic(ByVal x As Integer, ByVal y As Integer)
        Souris(Fenetre, "MouseDown", x, y)
        Souris(Fenetre, "MouseUp", x, y)
    End Sub

    Sub DoubleClic(ByVal x As Integer, ByVal y As Integer)
        Clic(x, y)
        Souris(Fenetre, "MouseDown", x, y, 2)
        Souris(Fenetre, "MouseDoubleClick", x, y, 2)
        Souris(Fenetre, "MouseUp", x, y, 2)
    End Sub

    Sub Touche(ByVal c As Char)
        GetType(visionneuse).GetMethod("OnKeyPress", Cache).Invoke(Vue, New Object() {New KeyPressEventArgs(c)})
    End Sub

    ''' <summary>
    ''' Picks texte in the list of an open Dialog2 or Dialog3 and presses OK (or Cancel).
    ''' </summary>
    Sub Choisir(ByVal dialogue As Form, ByVal texte As String, Optional ByVal valider As Boolean = True)
        Assert.True(dialogue.Visible)
        CType(Champ(dialogue, "_ListBox1"), ListBox).SelectedItem = texte
        CType(Champ(dialogue, If(valider, "_OK_Button", "_Cancel_Button")), Button).PerformClick()
        For i = 1 To 5
            Application.DoEvents()
            Thread.Sleep(20)
        Next
    End Sub

    ''' <summary>
    ''' Answers each modal box that corps opens: a message box is noted in Messages and closed, a
    ''' file dialog gets fichier, or is cancelled when fichier is Nothing.
    ''' </summary>
    Sub Repondre(ByVal corps As Action, Optional ByVal fichier As String = Nothing)
        Dim minuteur As New System.Windows.Forms.Timer With {.Interval = 30}
        AddHandler minuteur.Tick, Sub() Fermer(fichier)
        minuteur.Start()
        Try
            corps()
        Finally
            minuteur.Dispose()
        End Try
    End Sub

    Private Sub Fermer(ByVal fichier As String)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If Not f.Modal Or Not f.Visible Then Continue For
            Dim texte As FieldInfo = f.GetType().GetField("msgbox_text", Cache)
            If texte IsNot Nothing Then
                Messages.Add(texte.GetValue(f))
                f.Close()
            ElseIf fichier Is Nothing Then
                GetType(FileDialog).GetMethod("OnClickCancelButton", Cache).Invoke(Champ(f, "owner"), New Object() {Nothing, EventArgs.Empty})
            Else
                Dim dialogue As Object = Champ(f, "owner")
                CType(GetType(FileDialog).GetField("fileNameComboBox", Cache).GetValue(dialogue), ComboBox).Text = fichier
                CType(GetType(FileDialog).GetField("openSaveButton", Cache).GetValue(dialogue), Button).PerformClick()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Simuler, then Marche in the room piece: the viewer runs while scenario plays. Each item
    ''' that scenario yields is a condition that the next part waits for; at its end the viewer is
    ''' closed, if it is still open. Message boxes are answered as in Repondre.
    ''' </summary>
    Sub Simuler(ByVal scenario As IEnumerable(Of Func(Of Boolean)), Optional ByVal piece As String = "Pièce rectangulaire")
        Fenetre.Button6.PerformClick()
        Panneau.ComboBox1.SelectedItem = piece
        Dim pas As IEnumerator(Of Func(Of Boolean)) = scenario.GetEnumerator()
        Dim attente As Func(Of Boolean) = Function() True
        Dim limite As Date = Now.AddSeconds(20)
        Dim erreur As Exception = Nothing
        Dim fini As Boolean
        Dim minuteur As New System.Windows.Forms.Timer With {.Interval = 20}
        AddHandler minuteur.Tick, Sub()
                                      Try
                                          Fermer(Nothing)
                                          If fini Then Return
                                          If Not attente() Then
                                              If Now > limite Then Throw New TimeoutException("Le scénario attend encore.")
                                          ElseIf pas.MoveNext() Then
                                              attente = pas.Current
                                          Else
                                              fini = True
                                          End If
                                      Catch ex As Exception
                                          erreur = ex
                                          fini = True
                                      End Try
                                      If fini Then
                                          For Each v In Application.OpenForms.OfType(Of visionneuse).ToArray()
                                              v.Close()
                                          Next
                                      End If
                                  End Sub
        minuteur.Start()
        Panneau.Button1.PerformClick()
        minuteur.Dispose()
        If erreur IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(erreur).Throw()
    End Sub

    ''' <summary>
    ''' The chart of a run: step 20 at (250, 240) with the actions and the conditions given, linked
    ''' 10 → 20 and 20 → 10, all set through the editor and Dialog2 and Dialog3.
    ''' </summary>
    Sub Boucle(ByVal action10 As String, ByVal vers20 As String, ByVal action20 As String, ByVal vers10 As String)
        Fenetre.Button1.PerformClick()
        Clic(250, 240)
        Fenetre.Button2.PerformClick()
        Clic(250, 150)
        Clic(250, 240)
        Fenetre.Button2.PerformClick()
        Clic(250, 240)
        Clic(250, 150)
        DoubleClic(250, 150)
        Choisir(DialogueAction, action10)
        DoubleClic(250, 240)
        Choisir(DialogueAction, action20)
        DoubleClic(Liaisons(2).x, Liaisons(2).y)
        Choisir(DialogueCondition, vers20)
        DoubleClic(Liaisons(3).x, Liaisons(3).y)
        Choisir(DialogueCondition, vers10)
    End Sub
End Module
