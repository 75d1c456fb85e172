' Edits and simulates a Grafcet diagram of numbered steps joined by transitions, held in the
' arrays listeetapetrans and listeliaison. The text of Label1 is the edit mode: buttons set it,
' and the mouse handlers read it to place, drag, link or erase items. Each edit ends in majgraph,
' which redraws the whole diagram through a buffer and also records each transition's bar point
' for the next hit test. Button5 writes the diagram as an INI-style file and Button4 reads it back
' through GetPrivateProfileString. moteurpc runs the diagram from the active step derniereetape,
' and is called by label TextChanged handlers and Timer1.
Imports System.Runtime.InteropServices

Public Class Form1
    Dim listeetapetrans(10001) As etapetrans 'Configuration de 10 000 étapes et transitions max
    ''' <summary>
    ''' Slot 0 is never used, since transitions run from 1 to nbreliaison. bloc1 and bloc2 are the
    ''' source and target step indices, and -1 in both marks a removed or empty transition that is
    ''' neither drawn nor hit. texte is its condition. x and y are the point of its bar, written by
    ''' majgraph and read by the mouse handlers.
    ''' </summary>
    Dim listeliaison(10000) As liaison 'Configuration de 10 000 liaisons max
    ''' <summary>
    ''' nbreetape and nbreliaison are the highest indices in use, not counts, since every loop runs
    ''' up to them inclusive. blocencours is the step being dragged and liaisonencours the
    ''' transition being built. The last two are scratch counters that majgraph resets before each
    ''' use.
    ''' </summary>
    Dim nbreetape, nbreliaison, blocencours, liaisonencours, nbrebloc1liaison, nbrebloc2liaison As Single
    ''' <summary>
    ''' Index of the active step during simulation. majgraph draws its number in red, and moteurpc
    ''' and the delay timers move it along transitions.
    ''' </summary>
    Public derniereetape As Integer
    ''' <summary>
    ''' Each is True while Timer2 or Timer3 runs a delay, so repeated moteurpc calls do not restart
    ''' it; any transition that fires clears both.
    ''' </summary>
    Dim valtimer2, valtimer3 As Boolean
    ''' <summary>
    ''' Allocated once in Form1_Load; majgraph draws through a buffer of its own taken on each call.
    ''' </summary>
    Private BufferredGraphic As BufferedGraphics
    Private currentContext As BufferedGraphicsContext
    ''' <summary>
    ''' Reads one key of an INI-style file into the passed string, used as the buffer: at most nSize
    ''' - 1 characters followed by a null, or lpDefault when the key or file is missing. Button4
    ''' passes space-filled strings and reads the value back out of them.
    ''' </summary>
    Private Declare Function GetPrivateProfileString _
        Lib "kernel32" Alias "GetPrivateProfileStringA" ( _
        ByVal lpapplicationname As String, _
        ByVal lpKeyName As String, _
        ByVal lpDefault As String, _
        ByVal lpReturnedString As String, _
        ByVal nSize As Integer, _
        ByVal lpFileName As String) _
    As Long



    ''' <summary>
    ''' Buttons only set the mode text in Label1, and Form1_MouseDown acts on it at the next click,
    ''' so these strings must match the ones compared there character for character.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Label1.Text = "Cliquer pour installer une étape"
    End Sub

    ''' <summary>
    ''' The link is built over two clicks in Form1_MouseDown and is not counted in nbreliaison until
    ''' the second click.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Label1.Text = "Cliquer sur un bloc étape pour la liaison"
    End Sub

    Private Sub Form1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        majgraph()
    End Sub


    Private Sub Form1_AutoSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.AutoSizeChanged

    End Sub

    Private Sub Form1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
    End Sub

    ''' <summary>
    ''' This event is raised when the window handle is made, before Form1_Load sets the starting
    ''' diagram, so this first drawing works from the zeroed arrays.
    ''' </summary>
    Private Sub Form1_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.HandleCreated
        majgraph()
    End Sub

    ''' <summary>
    ''' Builds the same starting diagram as nouveau: step 0 at (250, 60), step 1 at (250, 150), and
    ''' transition 1 from step 0 to step 1 with condition "Marche". derniereetape is not set here
    ''' and keeps its default of 0.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        currentContext = BufferedGraphicsManager.Current
        BufferredGraphic = currentContext.Allocate(Me.CreateGraphics, Me.DisplayRectangle)
        BufferredGraphic.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        listeetapetrans(0).x = 250
        listeetapetrans(0).y = 60
        listeetapetrans(0).texte = ""
        listeetapetrans(1).x = 250
        listeetapetrans(1).y = 150
        listeetapetrans(1).texte = ""
        ' A value of 1 means two steps, indices 0 and 1, because nbreetape is the highest index in
        ' use.
        nbreetape = 1
        listeliaison(1).bloc1 = 0
        listeliaison(1).bloc2 = 1
        listeliaison(1).texte = "Marche"
        nbreliaison = 1
        majgraph()

    End Sub

    Private Sub Form1_MaximizedBoundsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MaximizedBoundsChanged

    End Sub

    Private Sub Form1_MaximumSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MaximumSizeChanged
        majgraph()
    End Sub

    ''' <summary>
    ''' Double-click opens the editor for what lies under the pointer. A step is hit strictly inside
    ''' its 40-pixel square, and a transition within 10 pixels of the bar point majgraph stored.
    ''' Both loops run in full, so when a point hits several items, the dialog is filled from the
    ''' last one hit.
    ''' </summary>
    Private Sub Form1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDoubleClick
        Dim I As Integer
        'Pour toutes les étapes
        For I = 0 To nbreetape
            If e.X < listeetapetrans(I).x + 20 And e.X > listeetapetrans(I).x - 20 And e.Y < listeetapetrans(I).y + 20 And e.Y > listeetapetrans(I).y - 20 Then
                ' Dialog2 gets the displayed number, I*10. majgraph later divides it by 10 to find
                ' the step again when Me.Tag is "action".
                Dialog2.Label2.Text = CStr(I * 10)
                Dialog2.Label3.Text = listeetapetrans(I).texte
                Dialog2.Show()
            End If
        Next
        'Pour toutes les liaisons
        For I = 1 To nbreliaison
            If e.X < listeliaison(I).x + 10 And e.X > listeliaison(I).x - 10 And e.Y < listeliaison(I).y + 10 And e.Y > listeliaison(I).y - 10 Then
                Dialog3.Label2.Text = CStr(listeliaison(I).bloc1 * 10) & " / " & CStr(listeliaison(I).bloc2 * 10)
                Dialog3.Label3.Text = listeliaison(I).texte
                ' Dialog3 keeps the transition index in its Tag, and majgraph reads it back when
                ' Me.Tag is "receptivite".
                Dialog3.Tag = I
                Dialog3.Show()

            End If
        Next
    End Sub

    ''' <summary>
    ''' MouseDown acts on the mode held in Label1.Text. Each If below reads the label after an
    ''' earlier one may have changed it, so their order matters.
    ''' </summary>
    Private Sub Form1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim I, J As Integer
        'Pour toutes les étapes
        For I = 0 To nbreetape
            If e.X < listeetapetrans(I).x + 20 And e.X > listeetapetrans(I).x - 20 And e.Y < listeetapetrans(I).y + 20 And e.Y > listeetapetrans(I).y - 20 Then
                ' In idle mode, clicking a step starts a drag that Form1_MouseMove follows and
                ' Form1_MouseUp ends.
                If Label1.Text = "Attente de commande" Then
                    Label1.Text = "Glisser pour déposer ce bloc"
                    blocencours = I
                End If
                ' The new transition takes the slot after the last one but is not counted yet. If
                ' the second click never comes, the next link simply reuses the slot.
                If Label1.Text = "Cliquer sur un bloc étape pour la liaison" Then
                    liaisonencours = nbreliaison + 1
                    listeliaison(liaisonencours).bloc1 = I
                    Label1.Text = "Cliquer sur un second bloc étape pour la liaison"
                End If
                If Label1.Text = "Cliquer sur un second bloc étape pour la liaison" Then
                    If listeliaison(liaisonencours).bloc1 <> I Then
                        listeliaison(liaisonencours).bloc2 = I
                        ' New links start with the condition "=1", which moteurpc treats as always
                        ' true. nbreliaison is committed last, so drawing and simulation only see
                        ' the transition once both ends are set.
                        listeliaison(liaisonencours).texte = "=1"
                        Label1.Text = "Attente de commande"
                        nbreliaison = liaisonencours
                    End If
                End If
                ' Clicking an existing step in insert mode jumps straight to the redraw, so no
                ' step is added below and the mode stays on insertion.
                If Label1.Text = "Cliquer pour installer une étape" Then
                    MsgBox("Attention, vous essayez d'installer une étape sur une autre : commande interdite.", MsgBoxStyle.Exclamation, )
                    GoTo suite
                End If
                If Label1.Text = "Cliquer sur une étape ou une transition pour l'effacer" Then
                    ' Steps 0 and 1, which nouveau always rebuilds, cannot be erased. The mode
                    ' returns to idle either way.
                    If I = 0 Or I = 1 Then
                        MsgBox("L'étape " & CStr(I * 10) & " ne peut être effacée.")
                        Label1.Text = "Attente de commande"
                    Else
                        ' Erasing does not shrink the array. The step is moved off screen and
                        ' marked, so nbreetape and the other steps' indices are unchanged, and the
                        ' slot is still drawn, saved and hit-tested at its new place.
                        listeetapetrans(I).x = -200
                        listeetapetrans(I).y = 0
                        listeetapetrans(I).texte = "enleve"

                        'Suppression des liaisons éventuelles
                        For J = 1 To nbreliaison
                            ' Every transition touching the erased step gets -1 ends, which
                            ' majgraph skips, and a bar point at (-100, -100), away from any
                            ' click.
                            If listeliaison(J).bloc1 = I Or listeliaison(J).bloc2 = I Then
                                listeliaison(J).bloc1 = -1
                                listeliaison(J).bloc2 = -1
                                listeliaison(J).x = -100
                                listeliaison(J).y = -100
                            End If
                        Next J

                        Label1.Text = "Attente de commande"
                    End If
                End If
            End If
        Next I
        'Pour toutes les liaisons
        For I = 1 To nbreliaison
            If e.X < listeliaison(I).x + 10 And e.X > listeliaison(I).x - 10 And e.Y < listeliaison(I).y + 10 And e.Y > listeliaison(I).y - 10 Then
                If Label1.Text = "Cliquer sur une étape ou une transition pour l'effacer" Then
                    ' Transition 1, from step 0 to step 1, cannot be erased. In delete mode, any
                    ' click on a transition returns to idle.
                    If I = 1 Then
                        MsgBox("Il est interdit de supprimer cette première transition")
                    Else
                        listeliaison(I).x = -100
                        listeliaison(I).y = -100
                        listeliaison(I).bloc1 = -1
                        listeliaison(I).bloc2 = -1
                    End If
                    Label1.Text = "Attente de commande"
                End If
            End If
        Next I
        ' Reached only when no step was hit, since a hit in this mode jumps to suite. The position
        ' snaps down to a 5-pixel grid: a click at (253, 148) gives Int(50.6)*5 = 250 and
        ' Int(29.6)*5 = 145.
        If Label1.Text = "Cliquer pour installer une étape" Then
            nbreetape = nbreetape + 1
            listeetapetrans(nbreetape).x = Int(e.X / 5) * 5
            listeetapetrans(nbreetape).y = Int(e.Y / 5) * 5
            listeetapetrans(nbreetape).texte = ""
            Label1.Text = "Attente de commande"
        End If
' Every path through MouseDown ends in a full redraw, which also recomputes the transition bar
' points used by the next hit test.
suite:
        majgraph()
    End Sub


    Private Sub Form1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        ' Commands take effect only once the first mouse move has turned "Demarrage" into idle.
        If Label1.Text = "Demarrage" Then Label1.Text = "Attente de commande"

        ' The redraw happens before the position update below, so each frame shows the step where
        ' the previous move left it.
        If Label1.Text = "Glisser pour déposer ce bloc" Then

            'Boîte de dessin
            majgraph()

        End If
        If Label1.Text = "Glisser pour déposer ce bloc" Then
            ' Dragged steps snap to the same 5-pixel grid as new ones.
            listeetapetrans(blocencours).x = Int(e.X / 5) * 5
            listeetapetrans(blocencours).y = Int(e.Y / 5) * 5
        End If

    End Sub
    ''' <summary>
    ''' Besides painting the whole diagram, majgraph stores each transition's bar point in
    ''' listeliaison, so hit tests in the mouse handlers are only as current as the last call.
    ''' Before drawing, it copies edits back from Dialog2 or Dialog3 when Me.Tag asks for it.
    ''' </summary>
    Sub majgraph()
        Dim I, J As Integer
        Dim m As Integer
        Dim graph As System.Drawing.Graphics
        Dim lieudraw As System.Drawing.Point
        Dim contexte As BufferedGraphicsContext
        'Mémorisation des modifications
        If Me.Tag = "action" Then
            ' The step index comes from dividing Dialog2's number by 10 (label "30" gives step 3).
            ' Clearing Tag makes the copy happen only once.
            listeetapetrans(Val(Dialog2.Label2.Text) / 10).texte = Dialog2.Label3.Text
            Me.Tag = ""
        End If
        If Me.Tag = "receptivite" Then
            ' Dialog3.Tag holds the transition index set on double-click.
            listeliaison(Val(Dialog3.Tag)).texte = Dialog3.Label3.Text
            Me.Tag = ""
        End If

        'mise à jour grafcet
        graph = Me.CreateGraphics
        lieudraw = New Point(0, 0)

        'Maj avec buffer
        contexte = BufferedGraphicsManager.Current
        ' A new buffer is taken on each redraw, sized to the current display rectangle, so resizes
        ' are followed. It and graph are released after Render.
        Dim BufferedGraphic As BufferedGraphics = contexte.Allocate(graph, Me.DisplayRectangle)
        BufferedGraphic.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality

        'Fond
        ' The resource gives a new bitmap on each call, released once drawn.
        Dim fond As Bitmap = My.Resources.perspective
        ' The background is drawn first, at the top-left corner, so everything later lies over it.
        BufferedGraphic.Graphics.DrawImage(fond, lieudraw)
        fond.Dispose()


        'Affichage des étapes
        For I = 0 To nbreetape
            If derniereetape = I Then
                ' The active step's number is red and the others are violet, placed about the
                ' centre of the square.
                BufferedGraphic.Graphics.DrawString(CStr(I * 10), Me.Font, Brushes.Red, listeetapetrans(I).x - 8, listeetapetrans(I).y - 7)
            Else
                BufferedGraphic.Graphics.DrawString(CStr(I * 10), Me.Font, Brushes.BlueViolet, listeetapetrans(I).x - 8, listeetapetrans(I).y - 7)
            End If
            ' The square spans 20 pixels on each side of the centre, the same area the mouse
            ' handlers test.
            BufferedGraphic.Graphics.DrawRectangle(Pens.Black, listeetapetrans(I).x - 20, listeetapetrans(I).y - 20, 40, 40)

            'Affichage du texte
            BufferedGraphic.Graphics.DrawString(listeetapetrans(I).texte, Me.Font, Brushes.Blue, listeetapetrans(I).x + 30, listeetapetrans(I).y - 10)

            'rectangle de texte
            If listeetapetrans(I).texte <> "" Then
                ' The action box grows by 5 pixels per character: "Aspirer", 7 characters, gives
                ' 7*5+12 = 47 pixels. The short line joins the square's right edge at x + 20 to
                ' the box at x + 25.
                BufferedGraphic.Graphics.DrawRectangle(Pens.Black, listeetapetrans(I).x + 25, listeetapetrans(I).y - 15, Len(listeetapetrans(I).texte) * 5 + 12, 30)
                BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(I).x + 20, listeetapetrans(I).y, listeetapetrans(I).x + 25, listeetapetrans(I).y)
            End If

            If I = 0 Then
                ' The inner square gives step 0 the double frame Grafcet uses for the initial
                ' step.
                BufferedGraphic.Graphics.DrawRectangle(Pens.Black, listeetapetrans(I).x - 15, listeetapetrans(I).y - 15, 30, 30)
            End If

            'Tracé liaison entre étapes
            BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(I).x, listeetapetrans(I).y + 20, listeetapetrans(I).x, listeetapetrans(I).y + 40)

        Next I
        'Affichage des liaisons 
        For I = 1 To nbreliaison
            ' Transitions with -1 ends are skipped, so they keep the bar point they last had,
            ' which is (-100, -100) after an erase.
            If listeliaison(I).bloc1 = -1 Or listeliaison(I).bloc2 = -1 Then

            Else
                'Dessine encadrement
                BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc2).x, listeetapetrans(listeliaison(I).bloc2).y - 20, listeetapetrans(listeliaison(I).bloc2).x, listeetapetrans(listeliaison(I).bloc2).y - 40)

            ' The route depends on the vertical gap between step centres. If bloc2 is less than 80
            ' pixels below bloc1, or above it, case 1 routes around. Otherwise case 2 goes down
            ' and across. Example: bloc1 at y 150 and bloc2 at y 60 give 190 > 20, case 1; bloc1
            ' at 60 and bloc2 at 150 give 100 > 110, false, case 2.
            If listeetapetrans(listeliaison(I).bloc1).y + 40 > listeetapetrans(listeliaison(I).bloc2).y - 40 Then
                'Cas 1 : b2 en dessus de b1 ou en dessous en sachant que object1 = 40 de largeur et 40 de hauteur
                nbrebloc2liaison = 0
                ' m ends as the lowest index among the transitions into the same bloc2, so when
                ' several links return to one step, only that one draws the arrow.
                For J = 1 To nbreliaison
                    If listeliaison(J).bloc2 = listeliaison(I).bloc2 Then
                        nbrebloc2liaison = nbrebloc2liaison + 1
                        If nbrebloc2liaison = 1 Then m = J
                    End If
                Next J
                ' With bloc2 slightly lower, the link runs along a vertical at the midpoint of the
                ' two columns. It goes from the bottom of bloc1's stub at y + 40 across to that
                ' vertical, then to the top of bloc2's stub at y - 40.
                If listeetapetrans(listeliaison(I).bloc1).y < listeetapetrans(listeliaison(I).bloc2).y Then
                    'b2 en dessus
                    'Dessin du haut
                    BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc2).x, listeetapetrans(listeliaison(I).bloc2).y - 40, (listeetapetrans(listeliaison(I).bloc2).x + listeetapetrans(listeliaison(I).bloc1).x) / 2, listeetapetrans(listeliaison(I).bloc2).y - 40)
                    'Dessin du bas
                    BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc1).x, listeetapetrans(listeliaison(I).bloc1).y + 40, (listeetapetrans(listeliaison(I).bloc2).x + listeetapetrans(listeliaison(I).bloc1).x) / 2, listeetapetrans(listeliaison(I).bloc1).y + 40)
                    'Tracé vertical
                    BufferedGraphic.Graphics.DrawLine(Pens.Black, (listeetapetrans(listeliaison(I).bloc2).x + listeetapetrans(listeliaison(I).bloc1).x) / 2, listeetapetrans(listeliaison(I).bloc2).y - 40, (listeetapetrans(listeliaison(I).bloc2).x + listeetapetrans(listeliaison(I).bloc1).x) / 2, listeetapetrans(listeliaison(I).bloc1).y + 40)
                    ' The arrow is two 5-pixel strokes meeting at the middle of the vertical, tip
                    ' upward since screen y grows downward. Its y works out to (bloc1.y + bloc2.y)
                    ' / 2 once the ±40 cancel.
                    If m = I Then
                        'Tracé de la flèche
                        BufferedGraphic.Graphics.DrawLine(Pens.Black, (listeetapetrans(listeliaison(I).bloc2).x + listeetapetrans(listeliaison(I).bloc1).x) / 2 - 5, (listeetapetrans(listeliaison(I).bloc2).y - 40 + listeetapetrans(listeliaison(I).bloc1).y + 40) / 2 + 5, (listeetapetrans(listeliaison(I).bloc2).x + listeetapetrans(listeliaison(I).bloc1).x) / 2, (listeetapetrans(listeliaison(I).bloc1).y + 40 + listeetapetrans(listeliaison(I).bloc2).y - 40) / 2)
                        BufferedGraphic.Graphics.DrawLine(Pens.Black, (listeetapetrans(listeliaison(I).bloc2).x + listeetapetrans(listeliaison(I).bloc1).x) / 2 + 5, (listeetapetrans(listeliaison(I).bloc2).y - 40 + listeetapetrans(listeliaison(I).bloc1).y + 40) / 2 + 5, (listeetapetrans(listeliaison(I).bloc2).x + listeetapetrans(listeliaison(I).bloc1).x) / 2, (listeetapetrans(listeliaison(I).bloc1).y + 40 + listeetapetrans(listeliaison(I).bloc2).y - 40) / 2)
                    End If
                Else
                    'b2 en dessous
                    'Dessin du haut
                    BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc2).x, listeetapetrans(listeliaison(I).bloc2).y - 40, listeetapetrans(listeliaison(I).bloc2).x - 70, listeetapetrans(listeliaison(I).bloc2).y - 40)
                    'Dessin du bas
                    BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc1).x, listeetapetrans(listeliaison(I).bloc1).y + 40, listeetapetrans(listeliaison(I).bloc2).x - 70, listeetapetrans(listeliaison(I).bloc1).y + 40)
                    'Tracé vertical
                    BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc2).x - 70, listeetapetrans(listeliaison(I).bloc2).y - 40, listeetapetrans(listeliaison(I).bloc2).x - 70, listeetapetrans(listeliaison(I).bloc1).y + 40)
                    ' Here bloc2 is level with or above bloc1, so the return runs up a vertical 70
                    ' pixels left of bloc2's column. With both steps at x 250, bloc2 at y 60 and
                    ' bloc1 at y 150, the vertical sits at x 180 from y 20 to y 190, and the arrow
                    ' tip is at (180, 105).
                    If m = I Then
                        'Tracé de la flèche
                        BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc2).x - 70 - 5, (listeetapetrans(listeliaison(I).bloc2).y - 40 + listeetapetrans(listeliaison(I).bloc1).y + 40) / 2 + 5, listeetapetrans(listeliaison(I).bloc2).x - 70, (listeetapetrans(listeliaison(I).bloc1).y + 40 + listeetapetrans(listeliaison(I).bloc2).y - 40) / 2)
                        BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc2).x - 70 + 5, (listeetapetrans(listeliaison(I).bloc2).y - 40 + listeetapetrans(listeliaison(I).bloc1).y + 40) / 2 + 5, listeetapetrans(listeliaison(I).bloc2).x - 70, (listeetapetrans(listeliaison(I).bloc1).y + 40 + listeetapetrans(listeliaison(I).bloc2).y - 40) / 2)
                    End If
                End If

                'cas redondance /1/ : pb écriture commun ou barre
                nbrebloc1liaison = 0
                ' The counts include this transition itself, so 1 means it is the only one leaving
                ' bloc1, or the only one entering bloc2.
                nbrebloc2liaison = 0
                For J = 1 To nbreliaison
                    If listeliaison(J).bloc1 = listeliaison(I).bloc1 Then nbrebloc1liaison = nbrebloc1liaison + 1
                    If listeliaison(J).bloc2 = listeliaison(I).bloc2 Then nbrebloc2liaison = nbrebloc2liaison + 1
                Next J
                ' The bar and condition are placed where they cannot clash with another
                ' transition. They go just under bloc1 if this is its only outgoing link, else
                ' just above bloc2 if this is its only incoming one, else in bloc1's column 50
                ' pixels above bloc2. The bar centre is saved as the hit point.
                If nbrebloc1liaison = 1 Then
                    BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc1).x - 10, listeetapetrans(listeliaison(I).bloc1).y + 30, listeetapetrans(listeliaison(I).bloc1).x + 10, listeetapetrans(listeliaison(I).bloc1).y + 30)
                    BufferedGraphic.Graphics.DrawString(listeliaison(I).texte, Me.Font, Brushes.Blue, listeetapetrans(listeliaison(I).bloc1).x + 20, listeetapetrans(listeliaison(I).bloc1).y + 20)
                    listeliaison(I).x = listeetapetrans(listeliaison(I).bloc1).x
                    listeliaison(I).y = listeetapetrans(listeliaison(I).bloc1).y + 30
                Else
                    If nbrebloc2liaison = 1 Then
                        BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc2).x - 10, listeetapetrans(listeliaison(I).bloc2).y - 30, listeetapetrans(listeliaison(I).bloc2).x + 10, listeetapetrans(listeliaison(I).bloc2).y - 30)
                        BufferedGraphic.Graphics.DrawString(listeliaison(I).texte, Me.Font, Brushes.Blue, listeetapetrans(listeliaison(I).bloc2).x + 20, listeetapetrans(listeliaison(I).bloc2).y - 40)
                        listeliaison(I).x = listeetapetrans(listeliaison(I).bloc2).x
                        listeliaison(I).y = listeetapetrans(listeliaison(I).bloc2).y - 30
                    Else
                        BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc1).x - 10, listeetapetrans(listeliaison(I).bloc2).y - 50, listeetapetrans(listeliaison(I).bloc1).x + 10, listeetapetrans(listeliaison(I).bloc2).y - 50)
                        BufferedGraphic.Graphics.DrawString(listeliaison(I).texte, Me.Font, Brushes.Blue, listeetapetrans(listeliaison(I).bloc1).x + 20, listeetapetrans(listeliaison(I).bloc2).y - 60)
                        listeliaison(I).x = listeetapetrans(listeliaison(I).bloc1).x
                        listeliaison(I).y = listeetapetrans(listeliaison(I).bloc2).y - 50
                    End If
                End If
            Else
                'Cas 2 : b2 à droite de b1

                'Dessin du haut
                BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc2).x, listeetapetrans(listeliaison(I).bloc2).y - 40, (listeetapetrans(listeliaison(I).bloc2).x + listeetapetrans(listeliaison(I).bloc1).x) / 2, listeetapetrans(listeliaison(I).bloc2).y - 40)
                'Dessin du bas
                BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc1).x, listeetapetrans(listeliaison(I).bloc2).y - 40, (listeetapetrans(listeliaison(I).bloc2).x + listeetapetrans(listeliaison(I).bloc1).x) / 2, listeetapetrans(listeliaison(I).bloc2).y - 40)
                'Tracé vertical bloc 1
                BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc1).x, listeetapetrans(listeliaison(I).bloc1).y + 40, listeetapetrans(listeliaison(I).bloc1).x, listeetapetrans(listeliaison(I).bloc2).y - 40)

                ' Both horizontals lie at bloc2.y - 40, so together they join the two columns, and
                ' the vertical runs down bloc1's column. For steps at (250, 60) and (250, 150),
                ' the horizontals have no length and the vertical covers y 100 to 110, joining the
                ' two stubs into one line.
                nbrebloc1liaison = 0
                nbrebloc2liaison = 0
                For J = 1 To nbreliaison
                    If listeliaison(J).bloc2 = listeliaison(I).bloc2 Then nbrebloc2liaison = nbrebloc2liaison + 1
                    If listeliaison(J).bloc1 = listeliaison(I).bloc1 Then nbrebloc1liaison = nbrebloc1liaison + 1
                Next J
                ' Case 2 tries the bloc2 side first and then the bloc1 side, the reverse of case
                ' 1.
                If nbrebloc2liaison = 1 Then  'Indique la position de la condition 
                    BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc2).x - 10, listeetapetrans(listeliaison(I).bloc2).y - 30, listeetapetrans(listeliaison(I).bloc2).x + 10, listeetapetrans(listeliaison(I).bloc2).y - 30)
                    BufferedGraphic.Graphics.DrawString(listeliaison(I).texte, Me.Font, Brushes.Blue, listeetapetrans(listeliaison(I).bloc2).x + 20, listeetapetrans(listeliaison(I).bloc2).y - 40)
                    listeliaison(I).x = listeetapetrans(listeliaison(I).bloc2).x
                    listeliaison(I).y = listeetapetrans(listeliaison(I).bloc2).y - 30
                Else
                    If nbrebloc1liaison = 1 Then  'Indique la position de la condition 
                        BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc1).x - 10, listeetapetrans(listeliaison(I).bloc1).y + 30, listeetapetrans(listeliaison(I).bloc1).x + 10, listeetapetrans(listeliaison(I).bloc1).y + 30)
                        BufferedGraphic.Graphics.DrawString(listeliaison(I).texte, Me.Font, Brushes.Blue, listeetapetrans(listeliaison(I).bloc1).x + 20, listeetapetrans(listeliaison(I).bloc1).y + 20)
                        listeliaison(I).x = listeetapetrans(listeliaison(I).bloc1).x
                        listeliaison(I).y = listeetapetrans(listeliaison(I).bloc1).y + 30
                    Else
                        BufferedGraphic.Graphics.DrawLine(Pens.Black, listeetapetrans(listeliaison(I).bloc1).x - 10, listeetapetrans(listeliaison(I).bloc2).y - 50, listeetapetrans(listeliaison(I).bloc1).x + 10, listeetapetrans(listeliaison(I).bloc2).y - 50)
                        BufferedGraphic.Graphics.DrawString(listeliaison(I).texte, Me.Font, Brushes.Blue, listeetapetrans(listeliaison(I).bloc1).x + 20, listeetapetrans(listeliaison(I).bloc2).y - 60)
                        listeliaison(I).x = listeetapetrans(listeliaison(I).bloc1).x
                        listeliaison(I).y = listeetapetrans(listeliaison(I).bloc2).y - 50
                    End If
                End If
            End If
            End If
        Next I


        ' Copies the finished frame to the form in one step; the buffer and the Graphics are then
        ' released.
        BufferedGraphic.Render() 'Render!
        'Render the graphic
        BufferedGraphic.Dispose()
        graph.Dispose()
    End Sub

    ''' <summary>
    ''' Releasing the button ends a drag, and the step keeps the last snapped position set by
    ''' Form1_MouseMove.
    ''' </summary>
    Private Sub Form1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        If Label1.Text = "Glisser pour déposer ce bloc" Then
            Label1.Text = "Attente de commande"
        End If
    End Sub


    ''' <summary>
    ''' Loads a diagram in the layout Button5 writes: the counts in [tailles], then the indexed keys
    ''' of [etapes] and [transitions].
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim I, J As Integer
        Dim section As String
        Dim strbuff As String
        Dim cle As String
        Dim strbuffliaison As String
        Dim nbreetapefichier, nbreliaisonfichier As Single
        Dim INIPathX As String
        OpenFileDialog1.ShowDialog()
        INIPathX = OpenFileDialog1.FileName
        strbuffliaison = Space(15)
        strbuff = Space(15)
        section = "tailles"
        GetPrivateProfileString(section, "nbreetape", "", strbuff, 15, INIPathX)
        GetPrivateProfileString(section, "nbreliaison", "", strbuffliaison, 15, INIPathX)
        ' Val reads the leading number of the padded buffer and stops at the null, so a missing
        ' key or file gives 0. A step count of 0 leaves the current diagram as it is apart from
        ' the redraw.
        If strbuffliaison = "" Then
            nbreliaisonfichier = 0
        Else
            nbreliaisonfichier = Val(strbuffliaison)
        End If
        If strbuff = "" Then
            nbreetapefichier = 0
        Else
            nbreetapefichier = Val(strbuff)
        End If
        If nbreetapefichier <> 0 Then
            ' nouveau resets the first entries and derniereetape before the file's counts replace
            ' its own. Slots beyond the new counts keep old data but lie outside every loop.
            nouveau()
            nbreliaison = nbreliaisonfichier
            nbreetape = nbreetapefichier
            ' The transition reads pass nSize 30, so strbuffliaison widens to 30 characters here.
            strbuffliaison = Space(30)
            strbuff = Space(15)
            section = "etapes"
            For J = 0 To nbreetape
                ' Keys are the field name followed by the index, as Button5 writes them: texte0,
                ' x0 and y0 for step 0.
                cle = "texte" & CStr(J)
                GetPrivateProfileString(section, cle, "", strbuff, 15, INIPathX)
                ' The returned value is followed by a null and the leftover padding. The null
                ' ends the value, and Left with I - 1 drops it. Example: "Aspirer" in 15 spaces
                ' puts the null at 8, so Left keeps 7 characters. Spaces in a text stay, and a
                ' text longer than 14 characters here, or 29 for transitions, is cut there.
                I = InStr(strbuff, Chr(0))
                listeetapetrans(J).texte = Microsoft.VisualBasic.Left(strbuff, I - 1)
                cle = "x" & CStr(J)
                GetPrivateProfileString(section, cle, "", strbuff, 15, INIPathX)
                ' Past the new value's null, the buffer still holds part of the previous text, but
                ' Val stops at the null, so "250" followed by leftovers still gives 250.
                listeetapetrans(J).x = Val(strbuff)
                cle = "y" & CStr(J)
                GetPrivateProfileString(section, cle, "", strbuff, 15, INIPathX)
                listeetapetrans(J).y = Val(strbuff)
                ' Refilling with spaces clears what a longer value left after the null.
                strbuff = Space(15)
            Next J
            section = "transitions"
            For J = 1 To nbreliaison
                cle = "texte" & CStr(J)
                GetPrivateProfileString(section, cle, "", strbuffliaison, 30, INIPathX)
                I = InStr(strbuffliaison, Chr(0))
                ' A transition with an empty or missing text is loaded with -1 ends, so it stays
                ' hidden, and its ends are not read.
                If Microsoft.VisualBasic.Left(strbuffliaison, I - 1) = "" Then
                    listeliaison(J).bloc1 = -1
                    listeliaison(J).bloc2 = -1
                Else
                    listeliaison(J).texte = Microsoft.VisualBasic.Left(strbuffliaison, I - 1)
                    cle = "bloc1" & CStr(J)
                    GetPrivateProfileString(section, cle, "", strbuffliaison, 30, INIPathX)
                    ' Erased transitions were saved with -1 ends, which Val reads back as -1, so
                    ' they reload hidden. Erased steps likewise come back off screen as "enleve".
                    listeliaison(J).bloc1 = Val(strbuffliaison)
                    cle = "bloc2" & CStr(J)
                    GetPrivateProfileString(section, cle, "", strbuffliaison, 30, INIPathX)
                    listeliaison(J).bloc2 = Val(strbuffliaison)
                    strbuffliaison = Space(30)
                End If
            Next J
        End If
        majgraph()
    End Sub


    ''' <summary>
    ''' Writes the diagram as an INI-style file that Button4 reads back, with keys formed from the
    ''' field name and the index.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        'enregistrer
        Dim I As Integer

        ' Any error during saving ends the method with a message, leaving the file as far as it
        ' was written.
        On Error GoTo fin
        SaveFileDialog1.ShowDialog()
        Dim INIPathX, nomfichier As String
        INIPathX = SaveFileDialog1.FileName
        ' With no file name, the file is "sans titre.isi" in the current directory. A chosen name
        ' is used as given, with no extension added.
        If INIPathX = "" Then
            INIPathX = "sans titre"
            nomfichier = INIPathX & ".isi"
        Else
            nomfichier = INIPathX
        End If
        Dim mon_objet, fic
        'creation de l'objet
        mon_objet = CreateObject("Scripting.FileSystemObject")
        fic = mon_objet.CreateTextFile(nomfichier, True)
        fic.writeline("[tailles]")
        ' The counts come first, since Button4 uses them to know how many indexed keys to read.
        fic.write("nbreetape=")
        fic.writeline(nbreetape)
        fic.write("nbreliaison=")
        fic.writeline(nbreliaison)
        fic.writeline("[etapes]")
        ' Every slot up to nbreetape is written, erased steps included, so indices stay aligned
        ' with the bloc1 and bloc2 values below.
        For I = 0 To nbreetape
            fic.write("texte" & CStr(I) & "=")
            fic.writeline(listeetapetrans(I).texte)
            fic.write("x" & CStr(I) & "=")
            fic.writeline(listeetapetrans(I).x)
            fic.write("y" & CStr(I) & "=")
            fic.writeline(listeetapetrans(I).y)
        Next I
        fic.writeline("[transitions]")
        For I = 1 To nbreliaison
            fic.write("texte" & CStr(I) & "=")
            fic.writeline(listeliaison(I).texte)
            fic.write("bloc1" & CStr(I) & "=")
            fic.writeline(listeliaison(I).bloc1)
            fic.write("bloc2" & CStr(I) & "=")
            fic.writeline(listeliaison(I).bloc2)
        Next I
        fic.Close()
        Exit Sub

fin:
        MsgBox("Erreur d'enregistrement du fichier " & nomfichier, MsgBoxStyle.Exclamation)
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dialog1.Show()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Label1.Text = "Cliquer sur une étape ou une transition pour l'effacer"
    End Sub

    Private Sub Label5_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Label5.DragEnter

    End Sub

    Private Sub Label5_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label5.TextChanged
        ' "=0" on Label5 resets the simulation to step 0 and puts the other inputs back to their
        ' rest values. Any other value moves the simulation on. Label6, Label7 and Label9, when
        ' their text changes here, raise their TextChanged handlers, and each of those calls
        ' moteurpc.
        If Label5.Text = "=0" Then
            derniereetape = 0
            Label6.Text = "/Marche"
            Label7.Text = "=0"
            Label9.Text = "=0"
            Label4.Text = "Aucune_action"
            derniereetape = 0
        Else
            moteurpc()
        End If

    End Sub


    ''' <summary>
    ''' Compares the condition of each transition leaving derniereetape with the input labels
    ''' Label5, Label6, Label7 and Label9. The first satisfied one in index order fires, and Label4
    ''' shows the new step's action. Each pass of the loop fires at most one transition, so a step
    ''' reached here is left only on a later call.
    ''' </summary>
    Sub moteurpc()
        ' Any runtime error, such as an index that points to no step, stops the simulation through
        ' the fin block.
        On Error GoTo fin
        Dim J, I As Double
        Dim flagetatetape As Object
        ' flagetatetape becomes 1 when some transition out of the active step is already
        ' satisfied. Label4 is then cleared, so an action shows only while its step is waiting.
        flagetatetape = 0
        'Vérifie si l'étape est déjà active et noube avec les + et - verticaux
        For I = 1 To nbreliaison
            If listeliaison(I).bloc1 = derniereetape Then
                If listeliaison(I).texte = "=1" Or listeliaison(I).texte = Label5.Text Or listeliaison(I).texte = Label6.Text Or listeliaison(I).texte = Label7.Text Or listeliaison(I).texte = Label9.Text Then flagetatetape = 1
            End If
        Next I
        If flagetatetape <> 1 Then
            Label4.Text = listeetapetrans(derniereetape).texte
        Else
            Label4.Text = ""
        End If

        'Vérifie si l'étape N est active sans ignorer les autres
        For J = 1 To nbreliaison
            If listeliaison(J).bloc1 = derniereetape Then


                'Effectuer le cas des deux triangles scnchro et à retard
                If listeliaison(J).texte = "Attente_1,5s" Or listeliaison(J).texte = "Attente_0,5s" Then
                    If listeliaison(J).texte = "Attente_1,5s" And valtimer2 = False Then
                        valtimer2 = True
                        Timer2.Tag = J
                        Timer2.Start()
                    Else
                        If listeliaison(J).texte = "Attente_0,5s" And valtimer3 = False Then
                            valtimer3 = True
                            Timer3.Tag = J
                            Timer3.Start()
                        End If
                    End If
                Else


                    'la ligne de transaction est atteinte et on a un fil
                    If J > nbreliaison Then Exit Sub
                    ' Example: with step 0 active and transition 1 ("Marche", 0 to 1), Label6
                    ' reading "Marche" matches here and step 1 becomes active.
                    If listeliaison(J).texte = Label5.Text Or listeliaison(J).texte = Label6.Text Or listeliaison(J).texte = Label7.Text Or listeliaison(J).texte = Label9.Text And listeliaison(J).texte <> "=1" Then

                        ' After a move, the action test is repeated for the new step, and both
                        ' delay timers are stopped, so a delay begun in the old step cannot fire
                        ' later.
                        derniereetape = listeliaison(J).bloc2
                        flagetatetape = 0
                        For I = 1 To nbreliaison
                            If listeliaison(I).bloc1 = derniereetape Then
                                If listeliaison(I).texte = "=1" Or listeliaison(I).texte = Label5.Text Or listeliaison(I).texte = Label6.Text Or listeliaison(I).texte = Label7.Text Or listeliaison(I).texte = Label9.Text Then flagetatetape = 1
                            End If
                        Next I
                        If flagetatetape <> 1 Then
                            Label4.Text = listeetapetrans(derniereetape).texte
                        Else
                            Label4.Text = ""
                        End If
                        valtimer2 = False
                        Timer2.Stop()
                        valtimer3 = False
                        Timer3.Stop()
                        'J est l'indice de la liaison
                        If J + 1 > nbreliaison Then GoTo sortie
                        J = nbreliaison + 1

                    'Ajout de l'action
                    'label5.text = Vision et label9.text = Indexeur
                    ElseIf listeliaison(J).texte = "=1" Then
                        derniereetape = listeliaison(J).bloc2
                        flagetatetape = 0
                        For I = 1 To nbreliaison
                            If listeliaison(I).bloc1 = derniereetape Then
                                If listeliaison(I).texte = "=1" Or listeliaison(I).texte = Label5.Text Or listeliaison(I).texte = Label6.Text Or listeliaison(I).texte = Label7.Text Or listeliaison(I).texte = Label9.Text Then flagetatetape = 1
                            End If
                        Next I
                        If flagetatetape <> 1 Then
                            Label4.Text = listeetapetrans(derniereetape).texte
                        Else
                            Label4.Text = ""
                        End If
                        valtimer2 = False
                        Timer2.Stop()
                        valtimer3 = False
                        Timer3.Stop()
                        J = nbreliaison + 1

                    'label6.text = Marche, label 7.text = M
                    ElseIf listeliaison(J).texte = "/M1" And Label7.Text <> "M1" Then
                        derniereetape = listeliaison(J).bloc2
                        flagetatetape = 0
                        For I = 1 To nbreliaison
                            If listeliaison(I).bloc1 = derniereetape Then
                                If listeliaison(I).texte = "=1" Or listeliaison(I).texte = Label5.Text Or listeliaison(I).texte = Label6.Text Or listeliaison(I).texte = Label7.Text Or listeliaison(I).texte = Label9.Text Then flagetatetape = 1
                            End If
                        Next I
                        If flagetatetape <> 1 Then
                            Label4.Text = listeetapetrans(derniereetape).texte
                        Else
                            Label4.Text = ""
                        End If
                        valtimer2 = False
                        Timer2.Stop()
                        valtimer3 = False
                        Timer3.Stop()
                        J = nbreliaison + 1

                    ElseIf listeliaison(J).texte = "/M2" And Label7.Text <> "M2" Then
                        derniereetape = listeliaison(J).bloc2
                        flagetatetape = 0
                        For I = 1 To nbreliaison
                            If listeliaison(I).bloc1 = derniereetape Then
                                If listeliaison(I).texte = "=1" Or listeliaison(I).texte = Label5.Text Or listeliaison(I).texte = Label6.Text Or listeliaison(I).texte = Label7.Text Or listeliaison(I).texte = Label9.Text Then flagetatetape = 1
                            End If
                        Next I
                        If flagetatetape <> 1 Then
                            Label4.Text = listeetapetrans(derniereetape).texte
                        Else
                            Label4.Text = ""
                        End If
                        valtimer2 = False
                        Timer2.Stop()
                        valtimer3 = False
                        Timer3.Stop()
                        J = nbreliaison + 1

                    ElseIf listeliaison(J).texte = "/M3" And Label7.Text <> "M3" Then
                        derniereetape = listeliaison(J).bloc2
                        flagetatetape = 0
                        For I = 1 To nbreliaison
                            If listeliaison(I).bloc1 = derniereetape Then
                                If listeliaison(I).texte = "=1" Or listeliaison(I).texte = Label5.Text Or listeliaison(I).texte = Label6.Text Or listeliaison(I).texte = Label7.Text Or listeliaison(I).texte = Label9.Text Then flagetatetape = 1
                            End If
                        Next I
                        If flagetatetape <> 1 Then
                            Label4.Text = listeetapetrans(derniereetape).texte
                        Else
                            Label4.Text = ""
                        End If
                        valtimer2 = False
                        Timer2.Stop()
                        valtimer3 = False
                        Timer3.Stop()
                        J = nbreliaison + 1

                    ElseIf listeliaison(J).texte = "/M4" And Label7.Text <> "M4" Then
                        derniereetape = listeliaison(J).bloc2
                        flagetatetape = 0
                        For I = 1 To nbreliaison
                            If listeliaison(I).bloc1 = derniereetape Then
                                If listeliaison(I).texte = "=1" Or listeliaison(I).texte = Label5.Text Or listeliaison(I).texte = Label6.Text Or listeliaison(I).texte = Label7.Text Or listeliaison(I).texte = Label9.Text Then flagetatetape = 1
                            End If
                        Next I
                        If flagetatetape <> 1 Then
                            Label4.Text = listeetapetrans(derniereetape).texte
                        Else
                            Label4.Text = ""
                        End If
                        valtimer2 = False
                        Timer2.Stop()
                        valtimer3 = False
                        Timer3.Stop()
                        J = nbreliaison + 1

                    ElseIf listeliaison(J).texte = "/M5" And Label7.Text <> "M5" Then
                        derniereetape = listeliaison(J).bloc2
                        flagetatetape = 0
                        For I = 1 To nbreliaison
                            If listeliaison(I).bloc1 = derniereetape Then
                                If listeliaison(I).texte = "=1" Or listeliaison(I).texte = Label5.Text Or listeliaison(I).texte = Label6.Text Or listeliaison(I).texte = Label7.Text Or listeliaison(I).texte = Label9.Text Then flagetatetape = 1
                            End If
                        Next I
                        If flagetatetape <> 1 Then
                            Label4.Text = listeetapetrans(derniereetape).texte
                        Else
                            Label4.Text = ""
                        End If
                        valtimer2 = False
                        Timer2.Stop()
                        valtimer3 = False
                        Timer3.Stop()
                        J = nbreliaison + 1
                    End If
                End If

            End If
        Next J
        ' Reached unless the transition that fired was the last one. Changing Label9 raises
        ' Label9_TextChanged, which calls moteurpc again before this call ends.
        If Label9.Text = "Rotation_effectuée" Then
            Label9.Text = "Rotation_finie"
            If Label5.Text = "Rotation_effectuée" Then Label5.Text = "Rotation_finie"
        End If
sortie:
        Exit Sub
fin:
        ' The recovery closes Dialog1 and stops Timer1, ending the periodic redraw and run, then
        ' restores Dialog1's combo box and control box before the message. Setting Label6 raises
        ' Label6_TextChanged, which calls moteurpc once more.
        Dialog1.Close()
        Label6.Text = "/Marche"
        Timer1.Stop()
        Dialog1.ComboBox1.Show()
        Dialog1.ControlBox = True
        visionneuse.Close()
        MsgBox("Erreur de programmation du Grafcet")

    End Sub


    Private Sub Label4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label4.TextChanged

    End Sub

    Private Sub Label6_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label6.TextChanged
        ' When Label5 holds the opposite Marche value, it is brought in line. That change runs
        ' moteurpc through Label5_TextChanged before the call below runs it again.
        If Label5.Text = "Marche" And Label6.Text = "/Marche" Then
            Label5.Text = "/Marche"
        End If
        If Label5.Text = "/Marche" And Label6.Text = "Marche" Then
            Label5.Text = "Marche"
        End If

        moteurpc()
    End Sub

    Private Sub Label7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label7.TextChanged
        moteurpc()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Each tick redraws, showing the active step in red, and then evaluates the transitions
        ' again.
        majgraph()
        moteurpc()

    End Sub

    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' When the delay ends, the move is made to the target of the transition whose index was
        ' saved in Tag. The action is shown without moteurpc's satisfied-condition test, and both
        ' timers and flags are cleared, so only one delay completes.
        Timer2.Stop()
        derniereetape = listeliaison(Timer2.Tag).bloc2
        Label4.Text = listeetapetrans(derniereetape).texte
        valtimer3 = False
        Timer3.Stop()
        valtimer2 = False
    End Sub

    Private Sub Timer3_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer3.Tick
        ' Same as Timer2_Tick, for the transition saved by the "Attente_0,5s" branch.
        Timer3.Stop()
        derniereetape = listeliaison(Timer3.Tag).bloc2
        Label4.Text = listeetapetrans(derniereetape).texte
        valtimer2 = False
        Timer2.Stop()
        valtimer3 = False
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        nouveau()

    End Sub

    ''' <summary>
    ''' Rebuilds the starting diagram and makes step 0 active. Only the counts are reset, so later
    ''' slots keep old values until reused, and every loop stops at the counts.
    ''' </summary>
    Public Sub nouveau()
        listeetapetrans(0).x = 250
        listeetapetrans(0).y = 60
        listeetapetrans(0).texte = ""
        listeetapetrans(1).x = 250
        listeetapetrans(1).y = 150
        listeetapetrans(1).texte = ""
        listeliaison(1).bloc1 = 0
        listeliaison(1).bloc2 = 1
        listeliaison(1).texte = "Marche"
        nbreetape = 1
        nbreliaison = 1
        derniereetape = 0
        majgraph()

    End Sub

    Private Sub Label9_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label9.TextChanged
        moteurpc()
    End Sub

    Private Sub Form1_PaddingChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.PaddingChanged

    End Sub

    ''' <summary>
    ''' Paint and the resize, scroll and style handlers each redraw the whole diagram, drawing on
    ''' the form through majgraph rather than through e.Graphics.
    ''' </summary>
    Private Sub Form1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        majgraph()
    End Sub

    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        majgraph()
    End Sub

    Private Sub Timer4_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer4.Tick

    End Sub

    Private Sub Form1_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeBegin
        majgraph()
    End Sub

    Private Sub Form1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles MyBase.Scroll
        majgraph()
    End Sub

    Private Sub Form1_StyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.StyleChanged
        majgraph()
    End Sub
End Class
