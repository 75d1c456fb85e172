' Runs a Direct3D window that shows a floor-and-wall scene with a small round robot moving on it.
' Main creates the device through InitializeGraphics, whose creation step fills two vertex
' buffers: the scene, shaped by Dialog1.ComboBox1.Text, and the robot centred on the origin. Main
' then alternates Render and Application.DoEvents while the form exists. Each Render reads a
' command from Form1.Label4, updates the shared position and heading fields, clamps them to the
' chosen layout and writes sensor states to Form1.Label5. Key presses and left-button drags change
' the same position and camera fields between frames.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace viewerdirect3d
    ''' <summary>
    ''' The viewer is itself the window the device renders into, using ClientSize, OnPaint and form
    ''' events. All simulation state lives in the fields below and is read and written by Render,
    ''' the input handlers and Main's loop on the same thread.
    ''' </summary>
    Public Class visionneuse

        ''' <summary>
        ''' Created in InitializeGraphics; Render, SetupMatrices and SetupLights use it directly, so
        ''' they must not run before initialization has succeeded.
        ''' </summary>
        Private device As Device = Nothing
        ''' <summary>
        ''' Scene geometry, meaning floor, walls and optional stairs, stored as a TriangleList;
        ''' nbretri says how many of its triangles Render draws.
        ''' </summary>
        Private vertexBuffer As VertexBuffer = Nothing
        ''' <summary>
        ''' Robot geometry built around the origin; Render places it with a world translation and
        ''' draws nbretri2 of its triangles.
        ''' </summary>
        Private vertexBuffer2 As VertexBuffer = Nothing
        Private texture As Texture = Nothing
        ''' <summary>
        ''' Filled in InitializeGraphics just before the device is created from it.
        ''' </summary>
        Private presentParams As New PresentParameters()
        ''' <summary>
        ''' Set by OnResize while the form is minimized or hidden; Render returns at once while it
        ''' is true, so the robot does not move during that time either.
        ''' </summary>
        Private pause As Boolean = False
        ''' <summary>
        ''' Triangle count written by OnCreateVertexBuffer. Each triangle takes three consecutive
        ''' vertices, so triangle n starts at vertex n * 3.
        ''' </summary>
        Private nbretri As Integer
        ''' <summary>
        ''' Robot triangle count: 36 after a fill, from 12 loop passes of 3 triangles each.
        ''' </summary>
        Private nbretri2 As Integer
        Private cosalpha As Single
        Private sinalpha As Single
        Private cosbeta As Single
        Private sinbeta As Single
        Private xinit As Single
        Private yinit As Single
        Private zinit As Single
        ''' <summary>
        ''' xfinal, yfinal and zfinal are scratch coordinates shared by both fill routines. Each
        ''' vertex copies them right after they are set, so their values between calls mean nothing.
        ''' </summary>
        Private xfinal As Single
        Private yfinal As Single
        Private zfinal As Single
        Private anglesourisx As Single
        Private anglesourisy As Single
        Private anglesourisinitx As Single
        Private anglesourisinity As Single
        Private anglesourisfiniy As Single
        Private anglesourisfinix As Single

        Private boutonenfonce As Boolean
        ''' <summary>
        ''' The couleurs fields hold VB RGB results as Single; they are turned back into integers
        ''' when stored as vertex colours.
        ''' </summary>
        Private couleurs1 As Single
        Private couleurs2 As Single
        Private couleurs3 As Single
        Private couleurs4 As Single
        Private couleurs5 As Single
        ''' <summary>
        ''' Camera z position. It starts at -2 in OnCreateDevice; keys scale it and left-button
        ''' drags shift it.
        ''' </summary>
        Private zoommanu As Single
        Private zoommanuinit As Single
        ''' <summary>
        ''' Mouse Y at the left-button press; every later drag offset is measured from this value.
        ''' </summary>
        Private valzoominit As Single
        Private clicencours As Boolean
        ''' <summary>
        ''' True between a left-button press and the next button release; MouseMove changes zoommanu
        ''' only while it is set.
        ''' </summary>
        Private cliczoomencours As Boolean
        ''' <summary>
        ''' aspix, aspiy and aspiz are the robot's world position. Commands, keys and wall clamps
        ''' move x and z; only the stair and platform-edge logic changes y.
        ''' </summary>
        Private aspix As Single
        Private aspiy As Single
        Private aspiz As Single
        ''' <summary>
        ''' Robot heading in radians. Moving forward adds cos to x and sin to z, so 0 points along
        ''' +x and π/2 along +z.
        ''' </summary>
        Private anglerotaaspi As Single
        ''' <summary>
        ''' Spiral accumulator. The straight, rotation and empty commands copy the heading into it,
        ''' so a spiral starts from the current direction.
        ''' </summary>
        Private anglerotaspiral As Single

        ''' <summary>
        ''' Sets a 500 by 300 client area with a fixed tool-window border and no maximize box. A
        ''' windowed device given no back-buffer size sizes its back buffer from this client area.
        ''' </summary>
        Public Sub New()
            Me.ClientSize = New System.Drawing.Size(500, 300)
            Me.Text = "Simulation aspirateur autonome"
            Me.MaximizeBox = False
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        End Sub

        ''' <summary>
        ''' Builds the device on adapter 0 with hardware rasterization, software vertex processing,
        ''' a discarded swap chain and a 16-bit depth buffer. It then runs the create and reset
        ''' handlers by hand, because the device already exists when the handlers are attached. A
        ''' DirectXException makes it return False, which Main reports in a message box; other
        ''' exception types are not caught here.
        ''' </summary>
        Public Function InitializeGraphics() As Boolean
            Try
                ' On choisit une fenêtre
                presentParams.Windowed = True
                ' On choisit un buffer d'échange 
                presentParams.SwapEffect = SwapEffect.Discard
                ' OnResetDevice turns on z-testing, which depends on this automatic depth surface.
                presentParams.EnableAutoDepthStencil = True
                presentParams.AutoDepthStencilFormat = DepthFormat.D16
                Me.device = New Device(0, DeviceType.Hardware, Me, CreateFlags.SoftwareVertexProcessing, New PresentParameters() {presentParams})

                ' DeviceReset fires after a device reset, when render states are back at their
                ' defaults, so this handler reapplies them.
                AddHandler device.DeviceReset, AddressOf OnResetDevice
                ' Create must run before the first Render, because it allocates and fills both
                ' vertex buffers that Render binds.
                OnCreateDevice(device, Nothing)
                OnResetDevice(device, Nothing)

                ' Clears any pause left by an earlier OnResize, so the first frames are drawn.
                pause = False
                Return True
            Catch e As DirectXException
                Return False
            End Try
        End Function 'InitializeGraphics


        ''' <summary>
        ''' Allocates two PositionColored buffers of 100000 vertices each in the default pool and
        ''' fills them straight away. The Created handlers let the same fill routines run again
        ''' whenever a buffer raises Created. The camera zoom is set here too, so every new device
        ''' starts with the camera at z = -2.
        ''' </summary>
        Public Sub OnCreateDevice(ByVal sender As Object, ByVal e As EventArgs)
            Dim dev As Device = CType(sender, Device)
            ' Capacity is counted in vertices: 100000 vertices hold 33333 triangles, well above
            ' what either fill routine writes.
            Me.vertexBuffer = New VertexBuffer(GetType(CustomVertex.PositionColored), 100000, dev, 0, Direct3D.VertexFormats.Diffuse Or Direct3D.VertexFormats.Position, Pool.Default)
            AddHandler vertexBuffer.Created, AddressOf OnCreateVertexBuffer
            ' Called directly so the buffer is filled now and not only when a later Created event
            ' arrives.
            OnCreateVertexBuffer(vertexBuffer, Nothing)
            Me.vertexBuffer2 = New VertexBuffer(GetType(CustomVertex.PositionColored), 100000, dev, 0, Direct3D.VertexFormats.Diffuse Or Direct3D.VertexFormats.Position, Pool.Default)

            AddHandler vertexBuffer2.Created, AddressOf OnCreateVertexBuffer2
            OnCreateVertexBuffer2(vertexBuffer2, Nothing)

            ' Both zoom fields start at -2, which puts the camera two units out on the -z side of
            ' the scene.
            zoommanuinit = -2
            zoommanu = -2

        End Sub 'OnCreateDevice

        ''' <summary>
        ''' With lighting off, each pixel takes the interpolated vertex diffuse colour. With culling
        ''' off, both faces of every wall and floor triangle are drawn whatever their winding.
        ''' </summary>
        Public Sub OnResetDevice(ByVal sender As Object, ByVal e As EventArgs)
            Dim dev As Device = CType(sender, Device)
            dev.RenderState.CullMode = Cull.None
            dev.RenderState.Lighting = False
            dev.RenderState.ZBufferEnable = True
        End Sub 'OnResetDevice

        ''' <summary>
        ''' Builds the robot as a ring around the y axis with radius 0.05 and height 0.04. Each pass
        ''' at angle iPiSurN adds a side quad as two triangles running from y = 0.04 down to 0. It
        ''' also adds one triangle joining the top rim to the centre point at the origin. The next
        ''' rim point lies DeuxPiSurN further around the ring.
        ''' </summary>
        Public Sub OnCreateVertexBuffer2(ByVal sender As Object, ByVal e As EventArgs)
            Dim vb As VertexBuffer = CType(sender, VertexBuffer)
            ' Lock(0, 0) locks the whole buffer and returns it as an array of vertices; writes go
            ' into that array until Unlock.
            Dim verts() As CustomVertex.PositionColored = CType(vb.Lock(0, 0), CustomVertex.PositionColored())
            Dim i As Integer


            ' Colour used for the centre vertex of every top triangle.
            couleurs1 = RGB(256, 0, 0)

            ' Reset so a refill after a device reset starts again at triangle 0.
            nbretri2 = 0
            For i = 0 To 11
                ' DeuxPiSurN is the angular width of one segment: each triangle of this pass spans
                ' from iPiSurN to iPiSurN + DeuxPiSurN around the y axis.
                Dim DeuxPiSurN As Single = 0.57119871330159055D
                ' Angle of this pass in radians is 2π·i/11, so i = 0 gives 0 and i = 11 gives 2π
                ' again.
                Dim iPiSurN As Single = CSng(Math.PI * 2 * i) / 11
                'sens direct
                yfinal = 0.04
                ' Sine feeds x and cosine feeds z, so angle 0 puts this vertex at (0, 0.04, 0.05),
                ' on the +z side.
                xfinal = 0.05 * CSng(Math.Sin(iPiSurN))
                zfinal = 0.05 * CSng(Math.Cos(iPiSurN))
                verts(nbretri2 * 3).X = xfinal
                verts(nbretri2 * 3).Y = yfinal
                verts(nbretri2 * 3).Z = zfinal

                ' The colour depends on the angle in radians: red falls by 10 per radian and green
                ' rises by 10. For example, angle 3 gives RGB(226, 30, 0).
                verts(nbretri2 * 3).Color = RGB(256 - iPiSurN * 10, iPiSurN * 10, 0)

                yfinal = 0.04
                xfinal = 0.05 * CSng(Math.Sin(iPiSurN + DeuxPiSurN))
                zfinal = 0.05 * CSng(Math.Cos(iPiSurN + DeuxPiSurN))
                verts(nbretri2 * 3 + 1).X = xfinal
                verts(nbretri2 * 3 + 1).Y = yfinal
                verts(nbretri2 * 3 + 1).Z = zfinal
                verts(nbretri2 * 3 + 1).Color = RGB(256 - iPiSurN * 10, iPiSurN * 10, 0)
                ' Third corner drops to y = 0 under the first, which closes the first half of the
                ' side quad.
                yfinal = 0
                xfinal = 0.05 * CSng(Math.Sin(iPiSurN))
                zfinal = 0.05 * CSng(Math.Cos(iPiSurN))
                verts(nbretri2 * 3 + 2).X = xfinal
                verts(nbretri2 * 3 + 2).Y = yfinal
                verts(nbretri2 * 3 + 2).Z = zfinal
                verts(nbretri2 * 3 + 2).Color = RGB(256 - iPiSurN * 10, iPiSurN * 10, 0)
                nbretri2 += 1

                ' Second half of the quad: bottom at this angle, bottom at the next angle, then
                ' top at the next angle.
                yfinal = 0
                xfinal = 0.05 * CSng(Math.Sin(iPiSurN))
                zfinal = 0.05 * CSng(Math.Cos(iPiSurN))
                verts(nbretri2 * 3).X = xfinal
                verts(nbretri2 * 3).Y = yfinal
                verts(nbretri2 * 3).Z = zfinal
                verts(nbretri2 * 3).Color = RGB(256 - iPiSurN * 10, iPiSurN * 10, 0)
                yfinal = 0
                xfinal = 0.05 * CSng(Math.Sin(iPiSurN + DeuxPiSurN))
                zfinal = 0.05 * CSng(Math.Cos(iPiSurN + DeuxPiSurN))
                verts(nbretri2 * 3 + 1).X = xfinal
                verts(nbretri2 * 3 + 1).Y = yfinal
                verts(nbretri2 * 3 + 1).Z = zfinal
                verts(nbretri2 * 3 + 1).Color = RGB(256 - iPiSurN * 10, iPiSurN * 10, 0)
                yfinal = 0.04
                xfinal = 0.05 * CSng(Math.Sin(iPiSurN + DeuxPiSurN))
                zfinal = 0.05 * CSng(Math.Cos(iPiSurN + DeuxPiSurN))
                verts(nbretri2 * 3 + 2).X = xfinal
                verts(nbretri2 * 3 + 2).Y = yfinal
                verts(nbretri2 * 3 + 2).Z = zfinal
                verts(nbretri2 * 3 + 2).Color = RGB(256 - iPiSurN * 10, iPiSurN * 10, 0)
                nbretri2 += 1
                ' Top triangle joins the rim at this angle, the origin and the rim at the next
                ' angle; its two rim vertices use a fixed yellowish colour.
                yfinal = 0.04
                xfinal = 0.05 * CSng(Math.Sin(iPiSurN))
                zfinal = 0.05 * CSng(Math.Cos(iPiSurN))
                verts(nbretri2 * 3).X = xfinal
                verts(nbretri2 * 3).Y = yfinal
                verts(nbretri2 * 3).Z = zfinal
                verts(nbretri2 * 3).Color = RGB(256, 240, 0)
                yfinal = 0
                xfinal = 0
                zfinal = 0
                verts(nbretri2 * 3 + 1).X = xfinal
                verts(nbretri2 * 3 + 1).Y = yfinal
                verts(nbretri2 * 3 + 1).Z = zfinal
                verts(nbretri2 * 3 + 1).Color = CInt(couleurs1)

                yfinal = 0.04
                xfinal = 0.05 * CSng(Math.Sin(iPiSurN + DeuxPiSurN))
                zfinal = 0.05 * CSng(Math.Cos(iPiSurN + DeuxPiSurN))
                verts(nbretri2 * 3 + 2).X = xfinal
                verts(nbretri2 * 3 + 2).Y = yfinal
                verts(nbretri2 * 3 + 2).Z = zfinal
                verts(nbretri2 * 3 + 2).Color = RGB(256, 240, 0)

                nbretri2 += 1

            Next i

            ' Unlock ends the write into the locked array; nbretri2 now stands at 36.
            vb.Unlock()
        End Sub 'OnCreateVertexBuffer2

        ''' <summary>
        ''' Builds the scene in world units running from about -1 to 1 in x and z, choosing the
        ''' layout from Dialog1.ComboBox1.Text at fill time. "Pièce rectangulaire" and "Plateforme"
        ''' share a full floor and side walls at x = ±1. The room's walls rise to y = 1.5, while the
        ''' platform's sides hang down to y = -1.5. Any other text builds an L-shaped floor, and
        ''' "Pièce avec escalier" adds stairs in its cut-out. nbretri goes up after every triangle
        ''' and ends as the count Render draws.
        ''' </summary>
        Public Sub OnCreateVertexBuffer(ByVal sender As Object, ByVal e As EventArgs)
            Dim vb As VertexBuffer = CType(sender, VertexBuffer)
            Dim verts() As CustomVertex.PositionColored = CType(vb.Lock(0, 0), CustomVertex.PositionColored())
            ' i and j are Single so they can step by 0.2 and 0.1 and be written straight into
            ' vertex coordinates.
            Dim i, j As Single


            ' Two blues alternate between the two triangles of each floor cell, which gives every
            ' cell a two-tone diagonal split; couleurs4 colours the walls that run along x.
            couleurs2 = RGB(0, 90, 140)
            couleurs3 = RGB(0, 125, 125)
            couleurs4 = RGB(256, 256, 256)

            'Pas de 0.2,   -1<  x,z< 1 

            If Dialog1.ComboBox1.Text = "Pièce rectangulaire" Or Dialog1.ComboBox1.Text = "Plateforme" Then

                ' Each floor cell from (i, j) to (i + 0.2, j + 0.2) becomes triangle (i, j), (i, j
                ' + 0.2), (i + 0.2, j + 0.2), then (i, j), (i + 0.2, j), (i + 0.2, j + 0.2).
                nbretri = 0

                'premiers blocs	
                For i = -1.0 To 0.8 Step 0.2
                    For j = -1.0 To 0.8 Step 0.2

                        zfinal = j
                        xfinal = i
                        yfinal = 0
                        verts(nbretri * 3).X = xfinal
                        verts(nbretri * 3).Y = yfinal
                        verts(nbretri * 3).Z = zfinal
                        verts(nbretri * 3).Color = CInt(couleurs2)

                        zfinal = j + 0.2
                        xfinal = i
                        yfinal = 0
                        verts(nbretri * 3 + 1).X = xfinal
                        verts(nbretri * 3 + 1).Y = yfinal
                        verts(nbretri * 3 + 1).Z = zfinal
                        verts(nbretri * 3 + 1).Color = CInt(couleurs2)

                        zfinal = j + 0.2
                        xfinal = i + 0.2
                        yfinal = 0
                        verts(nbretri * 3 + 2).X = xfinal
                        verts(nbretri * 3 + 2).Y = yfinal
                        verts(nbretri * 3 + 2).Z = zfinal
                        verts(nbretri * 3 + 2).Color = CInt(couleurs2)
                        nbretri += 1


                        zfinal = j
                        xfinal = i
                        yfinal = 0
                        verts(nbretri * 3).X = xfinal
                        verts(nbretri * 3).Y = yfinal
                        verts(nbretri * 3).Z = zfinal
                        verts(nbretri * 3).Color = CInt(couleurs3)

                        zfinal = j
                        xfinal = i + 0.2
                        yfinal = 0
                        verts(nbretri * 3 + 1).X = xfinal
                        verts(nbretri * 3 + 1).Y = yfinal
                        verts(nbretri * 3 + 1).Z = zfinal
                        verts(nbretri * 3 + 1).Color = CInt(couleurs3)

                        zfinal = j + 0.2
                        xfinal = i + 0.2
                        yfinal = 0
                        verts(nbretri * 3 + 2).X = xfinal
                        verts(nbretri * 3 + 2).Y = yfinal
                        verts(nbretri * 3 + 2).Z = zfinal
                        verts(nbretri * 3 + 2).Color = CInt(couleurs3)
                        nbretri += 1

                    Next j
                Next i

                'blocs formant les 4 murs verticaux 	

                For i = -1.0 To 1.0 Step 0.1

                    ' Left wall at x = -1 is built from strips running from z = i to i + 0.1. Its
                    ' top is at y = 1.5 in the room and y = -1.5 for the platform. The grey fades
                    ' along z: at i = -1 each channel is 256, at i = 0 it is 236, and at i = 1 it
                    ' is 216.
                    zfinal = i
                    xfinal = -1
                    yfinal = 0

                    'premières 4 faces

                    verts(nbretri * 3).X = xfinal
                    verts(nbretri * 3).Y = yfinal
                    verts(nbretri * 3).Z = zfinal
                    verts(nbretri * 3).Color = RGB(256 - (i + 1) * 20, 256 - (i + 1) * 20, 256 - (i + 1) * 20)

                    zfinal = i + 0.1
                    xfinal = -1
                    yfinal = 0

                    verts(nbretri * 3 + 1).X = xfinal
                    verts(nbretri * 3 + 1).Y = yfinal
                    verts(nbretri * 3 + 1).Z = zfinal
                    verts(nbretri * 3 + 1).Color = RGB(256 - (i + 1) * 20, 256 - (i + 1) * 20, 256 - (i + 1) * 20)

                    zfinal = i + 0.1
                    xfinal = -1
                    ' The same layout test repeats for every top vertex of the side walls, so
                    ' every copy must be edited together when the heights change.
                    If Dialog1.ComboBox1.Text = "Pièce rectangulaire" Then
                        yfinal = 1.5
                    Else
                        yfinal = -1.5
                    End If

                    verts(nbretri * 3 + 2).X = xfinal
                    verts(nbretri * 3 + 2).Y = yfinal
                    verts(nbretri * 3 + 2).Z = zfinal
                    verts(nbretri * 3 + 2).Color = RGB(256 - (i + 1) * 20, 256 - (i + 1) * 20, 256 - (i + 1) * 20)
                    nbretri += 1

                    zfinal = i
                    xfinal = -1
                    yfinal = 0

                    verts(nbretri * 3).X = xfinal
                    verts(nbretri * 3).Y = yfinal
                    verts(nbretri * 3).Z = zfinal
                    verts(nbretri * 3).Color = RGB(256 - (i + 1) * 20, 256 - (i + 1) * 20, 256 - (i + 1) * 20)

                    zfinal = i
                    xfinal = -1
                    If Dialog1.ComboBox1.Text = "Pièce rectangulaire" Then
                        yfinal = 1.5
                    Else
                        yfinal = -1.5
                    End If

                    verts(nbretri * 3 + 1).X = xfinal
                    verts(nbretri * 3 + 1).Y = yfinal
                    verts(nbretri * 3 + 1).Z = zfinal
                    verts(nbretri * 3 + 1).Color = RGB(256 - (i + 1) * 20, 256 - (i + 1) * 20, 256 - (i + 1) * 20)

                    zfinal = i + 0.1
                    xfinal = -1
                    If Dialog1.ComboBox1.Text = "Pièce rectangulaire" Then
                        yfinal = 1.5
                    Else
                        yfinal = -1.5
                    End If
                    verts(nbretri * 3 + 2).X = xfinal
                    verts(nbretri * 3 + 2).Y = yfinal
                    verts(nbretri * 3 + 2).Z = zfinal
                    verts(nbretri * 3 + 2).Color = RGB(256 - (i + 1) * 20, 256 - (i + 1) * 20, 256 - (i + 1) * 20)
                    nbretri += 1
                Next i


                ' Platform only: the z = -1 side hangs from the floor edge down to y = -1.5. The
                ' room has no wall on this side, which faces the camera at z = -2.
                If Dialog1.ComboBox1.Text = "Plateforme" Then
                    For i = -1.0 To 1.0 Step 0.1
                        xfinal = i
                        zfinal = -1.0
                        yfinal = 0

                        verts(nbretri * 3).X = xfinal
                        verts(nbretri * 3).Y = yfinal
                        verts(nbretri * 3).Z = zfinal
                        ' couleurs4 is assigned without CInt and relies on implicit conversion
                        ' from Single.
                        verts(nbretri * 3).Color = couleurs4

                        xfinal = i + 0.1
                        zfinal = -1.0
                        yfinal = 0

                        verts(nbretri * 3 + 1).X = xfinal
                        verts(nbretri * 3 + 1).Y = yfinal
                        verts(nbretri * 3 + 1).Z = zfinal
                        verts(nbretri * 3 + 1).Color = couleurs4
                        xfinal = i + 0.1
                        zfinal = -1.0
                        yfinal = -1.5

                        verts(nbretri * 3 + 2).X = xfinal
                        verts(nbretri * 3 + 2).Y = yfinal
                        verts(nbretri * 3 + 2).Z = zfinal
                        verts(nbretri * 3 + 2).Color = couleurs4
                        nbretri += 1


                        xfinal = i
                        zfinal = -1.0
                        yfinal = 0

                        verts(nbretri * 3).X = xfinal
                        verts(nbretri * 3).Y = yfinal
                        verts(nbretri * 3).Z = zfinal
                        verts(nbretri * 3).Color = couleurs4

                        xfinal = i
                        zfinal = -1.0
                        yfinal = -1.5

                        verts(nbretri * 3 + 1).X = xfinal
                        verts(nbretri * 3 + 1).Y = yfinal
                        verts(nbretri * 3 + 1).Z = zfinal
                        verts(nbretri * 3 + 1).Color = couleurs4
                        xfinal = i + 0.1
                        zfinal = -1.0
                        yfinal = -1.5

                        verts(nbretri * 3 + 2).X = xfinal
                        verts(nbretri * 3 + 2).Y = yfinal
                        verts(nbretri * 3 + 2).Z = zfinal
                        verts(nbretri * 3 + 2).Color = couleurs4
                        nbretri += 1

                    Next i
                End If

                ' Room back wall at z = 1. For strips starting at -0.5 < i < 0, the bottom
                ' vertices are raised to y = 1, so that stretch of wall starts one unit up and
                ' leaves a gap below it. For example, i = -0.3 puts the bottom at y = 1 for both x
                ' = -0.3 and x = -0.2.
                If Dialog1.ComboBox1.Text = "Pièce rectangulaire" Then

                    For i = -1.0 To 1.0 Step 0.1
                        xfinal = i
                        zfinal = 1.0
                        If i < 0 And i > -0.5 Then
                            yfinal = 1
                        Else
                            yfinal = 0
                        End If

                        verts(nbretri * 3).X = xfinal
                        verts(nbretri * 3).Y = yfinal
                        verts(nbretri * 3).Z = zfinal
                        verts(nbretri * 3).Color = couleurs4

                        xfinal = i + 0.1
                        zfinal = 1.0
                        If i < 0 And i > -0.5 Then
                            yfinal = 1
                        Else
                            yfinal = 0
                        End If

                        verts(nbretri * 3 + 1).X = xfinal
                        verts(nbretri * 3 + 1).Y = yfinal
                        verts(nbretri * 3 + 1).Z = zfinal
                        verts(nbretri * 3 + 1).Color = couleurs4
                        xfinal = i + 0.1
                        zfinal = 1.0
                        yfinal = 1.5

                        verts(nbretri * 3 + 2).X = xfinal
                        verts(nbretri * 3 + 2).Y = yfinal
                        verts(nbretri * 3 + 2).Z = zfinal
                        verts(nbretri * 3 + 2).Color = couleurs4
                        nbretri += 1

                        xfinal = i
                        zfinal = 1.0
                        If i < 0 And i > -0.5 Then
                            yfinal = 1
                        Else
                            yfinal = 0
                        End If

                        verts(nbretri * 3).X = xfinal
                        verts(nbretri * 3).Y = yfinal
                        verts(nbretri * 3).Z = zfinal
                        verts(nbretri * 3).Color = couleurs4

                        xfinal = i
                        zfinal = 1.0
                        yfinal = 1.5

                        verts(nbretri * 3 + 1).X = xfinal
                        verts(nbretri * 3 + 1).Y = yfinal
                        verts(nbretri * 3 + 1).Z = zfinal
                        verts(nbretri * 3 + 1).Color = couleurs4
                        xfinal = i + 0.1
                        zfinal = 1.0
                        yfinal = 1.5

                        verts(nbretri * 3 + 2).X = xfinal
                        verts(nbretri * 3 + 2).Y = yfinal
                        verts(nbretri * 3 + 2).Z = zfinal
                        verts(nbretri * 3 + 2).Color = couleurs4
                        nbretri += 1
                    Next i
                Else
                    ' Platform z = 1 side, hanging from the floor edge down to y = -1.5 like the
                    ' others.
                    For i = -1.0 To 1.0 Step 0.1

                        xfinal = i
                        zfinal = 1.0
                        yfinal = 0

                        verts(nbretri * 3).X = xfinal
                        verts(nbretri * 3).Y = yfinal
                        verts(nbretri * 3).Z = zfinal
                        verts(nbretri * 3).Color = couleurs4

                        xfinal = i + 0.1
                        zfinal = 1.0
                        yfinal = 0

                        verts(nbretri * 3 + 1).X = xfinal
                        verts(nbretri * 3 + 1).Y = yfinal
                        verts(nbretri * 3 + 1).Z = zfinal
                        verts(nbretri * 3 + 1).Color = couleurs4
                        xfinal = i + 0.1
                        zfinal = 1.0
                        yfinal = -1.5

                        verts(nbretri * 3 + 2).X = xfinal
                        verts(nbretri * 3 + 2).Y = yfinal
                        verts(nbretri * 3 + 2).Z = zfinal
                        verts(nbretri * 3 + 2).Color = couleurs4
                        nbretri += 1

                        xfinal = i
                        zfinal = 1.0
                        yfinal = 0

                        verts(nbretri * 3).X = xfinal
                        verts(nbretri * 3).Y = yfinal
                        verts(nbretri * 3).Z = zfinal
                        verts(nbretri * 3).Color = couleurs4

                        xfinal = i
                        zfinal = 1.0
                        yfinal = -1.5

                        verts(nbretri * 3 + 1).X = xfinal
                        verts(nbretri * 3 + 1).Y = yfinal
                        verts(nbretri * 3 + 1).Z = zfinal
                        verts(nbretri * 3 + 1).Color = couleurs4
                        xfinal = i + 0.1
                        zfinal = 1.0
                        yfinal = -1.5

                        verts(nbretri * 3 + 2).X = xfinal
                        verts(nbretri * 3 + 2).Y = yfinal
                        verts(nbretri * 3 + 2).Z = zfinal
                        verts(nbretri * 3 + 2).Color = couleurs4
                        nbretri += 1

                    Next i
                End If

                ' Right wall at x = 1 mirrors the left wall, with the same grey fade and the same
                ' height choice.
                For i = -1.0 To 1.0 Step 0.1

                    zfinal = i
                    xfinal = 1.0
                    yfinal = 0

                    verts(nbretri * 3).X = xfinal
                    verts(nbretri * 3).Y = yfinal
                    verts(nbretri * 3).Z = zfinal
                    verts(nbretri * 3).Color = RGB(256 - (i + 1) * 20, 256 - (i + 1) * 20, 256 - (i + 1) * 20)

                    zfinal = i + 0.1
                    xfinal = 1.0
                    yfinal = 0

                    verts(nbretri * 3 + 1).X = xfinal
                    verts(nbretri * 3 + 1).Y = yfinal
                    verts(nbretri * 3 + 1).Z = zfinal
                    verts(nbretri * 3 + 1).Color = RGB(256 - (i + 1) * 20, 256 - (i + 1) * 20, 256 - (i + 1) * 20)

                    zfinal = i + 0.1
                    xfinal = 1.0
                    If Dialog1.ComboBox1.Text = "Pièce rectangulaire" Then
                        yfinal = 1.5
                    Else
                        yfinal = -1.5
                    End If
                    verts(nbretri * 3 + 2).X = xfinal
                    verts(nbretri * 3 + 2).Y = yfinal
                    verts(nbretri * 3 + 2).Z = zfinal
                    verts(nbretri * 3 + 2).Color = RGB(256 - (i + 1) * 20, 256 - (i + 1) * 20, 256 - (i + 1) * 20)
                    nbretri += 1

                    zfinal = i
                    xfinal = 1.0
                    yfinal = 0

                    verts(nbretri * 3).X = xfinal
                    verts(nbretri * 3).Y = yfinal
                    verts(nbretri * 3).Z = zfinal
                    verts(nbretri * 3).Color = RGB(256 - (i + 1) * 20, 256 - (i + 1) * 20, 256 - (i + 1) * 20)

                    zfinal = i
                    xfinal = 1.0
                    If Dialog1.ComboBox1.Text = "Pièce rectangulaire" Then
                        yfinal = 1.5
                    Else
                        yfinal = -1.5
                    End If
                    verts(nbretri * 3 + 1).X = xfinal
                    verts(nbretri * 3 + 1).Y = yfinal
                    verts(nbretri * 3 + 1).Z = zfinal
                    verts(nbretri * 3 + 1).Color = RGB(256 - (i + 1) * 20, 256 - (i + 1) * 20, 256 - (i + 1) * 20)

                    zfinal = i + 0.1
                    xfinal = 1.0
                    If Dialog1.ComboBox1.Text = "Pièce rectangulaire" Then
                        yfinal = 1.5
                    Else
                        yfinal = -1.5
                    End If

                    verts(nbretri * 3 + 2).X = xfinal
                    verts(nbretri * 3 + 2).Y = yfinal
                    verts(nbretri * 3 + 2).Z = zfinal
                    verts(nbretri * 3 + 2).Color = RGB(256 - (i + 1) * 20, 256 - (i + 1) * 20, 256 - (i + 1) * 20)
                    nbretri += 1
                Next i
            Else

                ' L layout: the j loop starts at 0 for columns with i > 0. Those columns get floor
                ' only for z ≥ 0, which leaves the quarter with larger x and negative z without
                ' floor.
                nbretri = 0
                'premiers blocs	
                For i = -1.0 To 0.8 Step 0.2
                    ' For i = 0.2 the first cell runs from z = 0 to 0.2; for i = -1 it runs from z
                    ' = -1 to -0.8.
                    For j = If(i > 0, 0, -1) To 0.8 Step 0.2

                        zfinal = j
                        xfinal = i
                        yfinal = 0
                        verts(nbretri * 3).X = xfinal
                        verts(nbretri * 3).Y = yfinal
                        verts(nbretri * 3).Z = zfinal
                        verts(nbretri * 3).Color = CInt(couleurs2)

                        zfinal = j + 0.2
                        xfinal = i
                        yfinal = 0
                        verts(nbretri * 3 + 1).X = xfinal
                        verts(nbretri * 3 + 1).Y = yfinal
                        verts(nbretri * 3 + 1).Z = zfinal
                        verts(nbretri * 3 + 1).Color = CInt(couleurs2)

                        zfinal = j + 0.2
                        xfinal = i + 0.2
                        yfinal = 0
                        verts(nbretri * 3 + 2).X = xfinal
                        verts(nbretri * 3 + 2).Y = yfinal
                        verts(nbretri * 3 + 2).Z = zfinal
                        verts(nbretri * 3 + 2).Color = CInt(couleurs2)
                        nbretri += 1


                        zfinal = j
                        xfinal = i
                        yfinal = 0
                        verts(nbretri * 3).X = xfinal
                        verts(nbretri * 3).Y = yfinal
                        verts(nbretri * 3).Z = zfinal
                        verts(nbretri * 3).Color = CInt(couleurs3)

                        zfinal = j
                        xfinal = i + 0.2
                        yfinal = 0
                        verts(nbretri * 3 + 1).X = xfinal
                        verts(nbretri * 3 + 1).Y = yfinal
                        verts(nbretri * 3 + 1).Z = zfinal
                        verts(nbretri * 3 + 1).Color = CInt(couleurs3)

                        zfinal = j + 0.2
                        xfinal = i + 0.2
                        yfinal = 0
                        verts(nbretri * 3 + 2).X = xfinal
                        verts(nbretri * 3 + 2).Y = yfinal
                        verts(nbretri * 3 + 2).Z = zfinal
                        verts(nbretri * 3 + 2).Color = CInt(couleurs3)
                        nbretri += 1

                    Next j
                Next i

                ' Full-length left wall; in this branch it always rises to 1.5, because the
                ' platform never reaches it.
                For j = -1.0 To 1.0 Step 0.1

                    zfinal = j
                    xfinal = -1
                    yfinal = 0

                    'premières 4 faces

                    verts(nbretri * 3).X = xfinal
                    verts(nbretri * 3).Y = yfinal
                    verts(nbretri * 3).Z = zfinal
                    verts(nbretri * 3).Color = RGB(256 - (j + 1) * 20, 256 - (j + 1) * 20, 256 - (j + 1) * 20)

                    zfinal = j + 0.1
                    xfinal = -1
                    yfinal = 0

                    verts(nbretri * 3 + 1).X = xfinal
                    verts(nbretri * 3 + 1).Y = yfinal
                    verts(nbretri * 3 + 1).Z = zfinal
                    verts(nbretri * 3 + 1).Color = RGB(256 - (j + 1) * 20, 256 - (j + 1) * 20, 256 - (j + 1) * 20)

                    zfinal = j + 0.1
                    xfinal = -1
                    yfinal = 1.5

                    verts(nbretri * 3 + 2).X = xfinal
                    verts(nbretri * 3 + 2).Y = yfinal
                    verts(nbretri * 3 + 2).Z = zfinal
                    verts(nbretri * 3 + 2).Color = RGB(256 - (j + 1) * 20, 256 - (j + 1) * 20, 256 - (j + 1) * 20)
                    nbretri += 1

                    zfinal = j
                    xfinal = -1
                    yfinal = 0

                    verts(nbretri * 3).X = xfinal
                    verts(nbretri * 3).Y = yfinal
                    verts(nbretri * 3).Z = zfinal
                    verts(nbretri * 3).Color = RGB(256 - (j + 1) * 20, 256 - (j + 1) * 20, 256 - (j + 1) * 20)

                    zfinal = j
                    xfinal = -1
                    yfinal = 1.5

                    verts(nbretri * 3 + 1).X = xfinal
                    verts(nbretri * 3 + 1).Y = yfinal
                    verts(nbretri * 3 + 1).Z = zfinal
                    verts(nbretri * 3 + 1).Color = RGB(256 - (j + 1) * 20, 256 - (j + 1) * 20, 256 - (j + 1) * 20)

                    zfinal = j + 0.1
                    xfinal = -1
                    yfinal = 1.5

                    verts(nbretri * 3 + 2).X = xfinal
                    verts(nbretri * 3 + 2).Y = yfinal
                    verts(nbretri * 3 + 2).Z = zfinal
                    verts(nbretri * 3 + 2).Color = RGB(256 - (j + 1) * 20, 256 - (j + 1) * 20, 256 - (j + 1) * 20)
                    nbretri += 1
                Next j

                ' Back wall at z = 1, with the same raised bottom for -0.5 < j < 0 as in the
                ' rectangular room.
                For j = -1.0 To 1.0 Step 0.1
                    xfinal = j
                    zfinal = 1.0
                    If j < 0 And j > -0.5 Then
                        yfinal = 1
                    Else
                        yfinal = 0
                    End If

                    verts(nbretri * 3).X = xfinal
                    verts(nbretri * 3).Y = yfinal
                    verts(nbretri * 3).Z = zfinal
                    verts(nbretri * 3).Color = couleurs4

                    xfinal = j + 0.1
                    zfinal = 1.0
                    If j < 0 And j > -0.5 Then
                        yfinal = 1
                    Else
                        yfinal = 0
                    End If
                    verts(nbretri * 3 + 1).X = xfinal
                    verts(nbretri * 3 + 1).Y = yfinal
                    verts(nbretri * 3 + 1).Z = zfinal
                    verts(nbretri * 3 + 1).Color = couleurs4
                    xfinal = j + 0.1
                    zfinal = 1.0
                    yfinal = 1.5

                    verts(nbretri * 3 + 2).X = xfinal
                    verts(nbretri * 3 + 2).Y = yfinal
                    verts(nbretri * 3 + 2).Z = zfinal
                    verts(nbretri * 3 + 2).Color = couleurs4
                    nbretri += 1


                    xfinal = j
                    zfinal = 1.0
                    If j < 0 And j > -0.5 Then
                        yfinal = 1
                    Else
                        yfinal = 0
                    End If
                    verts(nbretri * 3).X = xfinal
                    verts(nbretri * 3).Y = yfinal
                    verts(nbretri * 3).Z = zfinal
                    verts(nbretri * 3).Color = couleurs4
                    xfinal = j
                    zfinal = 1.0
                    yfinal = 1.5

                    verts(nbretri * 3 + 1).X = xfinal
                    verts(nbretri * 3 + 1).Y = yfinal
                    verts(nbretri * 3 + 1).Z = zfinal
                    verts(nbretri * 3 + 1).Color = couleurs4
                    xfinal = j + 0.1
                    zfinal = 1.0
                    yfinal = 1.5

                    verts(nbretri * 3 + 2).X = xfinal
                    verts(nbretri * 3 + 2).Y = yfinal
                    verts(nbretri * 3 + 2).Z = zfinal
                    verts(nbretri * 3 + 2).Color = couleurs4
                    nbretri += 1
                Next j

                ' Right wall covers only z = 0 to 1, beside the part of the floor that reaches x =
                ' 1.
                For j = 0 To 1.0 Step 0.1

                    zfinal = j
                    xfinal = 1.0
                    yfinal = 0

                    verts(nbretri * 3).X = xfinal
                    verts(nbretri * 3).Y = yfinal
                    verts(nbretri * 3).Z = zfinal
                    verts(nbretri * 3).Color = RGB(256 - (j + 1) * 20, 256 - (j + 1) * 20, 256 - (j + 1) * 20)

                    zfinal = j + 0.1
                    xfinal = 1.0
                    yfinal = 0

                    verts(nbretri * 3 + 1).X = xfinal
                    verts(nbretri * 3 + 1).Y = yfinal
                    verts(nbretri * 3 + 1).Z = zfinal
                    verts(nbretri * 3 + 1).Color = RGB(256 - (j + 1) * 20, 256 - (j + 1) * 20, 256 - (j + 1) * 20)

                    zfinal = j + 0.1
                    xfinal = 1.0
                    yfinal = 1.5

                    verts(nbretri * 3 + 2).X = xfinal
                    verts(nbretri * 3 + 2).Y = yfinal
                    verts(nbretri * 3 + 2).Z = zfinal
                    verts(nbretri * 3 + 2).Color = RGB(256 - (j + 1) * 20, 256 - (j + 1) * 20, 256 - (j + 1) * 20)
                    nbretri += 1


                    zfinal = j
                    xfinal = 1.0
                    yfinal = 0

                    verts(nbretri * 3).X = xfinal
                    verts(nbretri * 3).Y = yfinal
                    verts(nbretri * 3).Z = zfinal
                    verts(nbretri * 3).Color = RGB(256 - (j + 1) * 20, 256 - (j + 1) * 20, 256 - (j + 1) * 20)

                    zfinal = j
                    xfinal = 1.0
                    yfinal = 1.5

                    verts(nbretri * 3 + 1).X = xfinal
                    verts(nbretri * 3 + 1).Y = yfinal
                    verts(nbretri * 3 + 1).Z = zfinal
                    verts(nbretri * 3 + 1).Color = RGB(256 - (j + 1) * 20, 256 - (j + 1) * 20, 256 - (j + 1) * 20)

                    zfinal = j + 0.1
                    xfinal = 1.0
                    yfinal = 1.5

                    verts(nbretri * 3 + 2).X = xfinal
                    verts(nbretri * 3 + 2).Y = yfinal
                    verts(nbretri * 3 + 2).Z = zfinal
                    verts(nbretri * 3 + 2).Color = RGB(256 - (j + 1) * 20, 256 - (j + 1) * 20, 256 - (j + 1) * 20)
                    nbretri += 1
                Next j

                ' Stairs fill the cut-out, starting at i = 0.2 in steps of 0.2. Each step is a
                ' flat tread at y = -i from x = i to i + 0.2 and from z = -1 to 0. It also has a
                ' vertical face at z = 0 running from y = -i up to 0. For example, i = 0.4 gives a
                ' tread at y = -0.4 over x = 0.4 to 0.6.
                If Dialog1.ComboBox1.Text = "Pièce avec escalier" Then
                    For i = 0.2 To 0.8 Step 0.2
                        zfinal = -1
                        xfinal = i
                        yfinal = -i

                        verts(nbretri * 3).X = xfinal
                        verts(nbretri * 3).Y = yfinal
                        verts(nbretri * 3).Z = zfinal
                        ' Tread blue channel falls with depth as 150 - i·40, so it is 142 at i =
                        ' 0.2 and 118 at i = 0.8.
                        verts(nbretri * 3).Color = RGB(110, 100, 150 - i * 40)

                        zfinal = 0
                        xfinal = i
                        yfinal = -i

                        verts(nbretri * 3 + 1).X = xfinal
                        verts(nbretri * 3 + 1).Y = yfinal
                        verts(nbretri * 3 + 1).Z = zfinal
                        verts(nbretri * 3 + 1).Color = RGB(110, 100, 150 - i * 40)

                        zfinal = -1
                        xfinal = i + 0.2
                        yfinal = -i

                        verts(nbretri * 3 + 2).X = xfinal
                        verts(nbretri * 3 + 2).Y = yfinal
                        verts(nbretri * 3 + 2).Z = zfinal
                        verts(nbretri * 3 + 2).Color = RGB(110, 100, 150 - i * 40)
                        nbretri += 1


                        zfinal = 0
                        xfinal = i
                        yfinal = -i


                        verts(nbretri * 3).X = xfinal
                        verts(nbretri * 3).Y = yfinal
                        verts(nbretri * 3).Z = zfinal
                        verts(nbretri * 3).Color = RGB(110, 100, 150 - i * 40)

                        zfinal = 0
                        xfinal = i + 0.2
                        yfinal = -i

                        verts(nbretri * 3 + 1).X = xfinal
                        verts(nbretri * 3 + 1).Y = yfinal
                        verts(nbretri * 3 + 1).Z = zfinal
                        verts(nbretri * 3 + 1).Color = RGB(110, 100, 150 - i * 40)

                        zfinal = -1
                        xfinal = i + 0.2
                        yfinal = -i

                        verts(nbretri * 3 + 2).X = xfinal
                        verts(nbretri * 3 + 2).Y = yfinal
                        verts(nbretri * 3 + 2).Z = zfinal
                        verts(nbretri * 3 + 2).Color = RGB(110, 100, 150 - i * 40)
                        nbretri += 1

                        zfinal = 0
                        xfinal = i
                        yfinal = -i

                        verts(nbretri * 3).X = xfinal
                        verts(nbretri * 3).Y = yfinal
                        verts(nbretri * 3).Z = zfinal
                        verts(nbretri * 3).Color = RGB(256, 256, 256 - (i - 0.2) * 30)

                        zfinal = 0
                        xfinal = i
                        yfinal = 0

                        verts(nbretri * 3 + 1).X = xfinal
                        verts(nbretri * 3 + 1).Y = yfinal
                        verts(nbretri * 3 + 1).Z = zfinal
                        verts(nbretri * 3 + 1).Color = RGB(256, 256, 256 - (i - 0.2) * 30)

                        zfinal = 0
                        xfinal = i + 0.2
                        yfinal = -i

                        verts(nbretri * 3 + 2).X = xfinal
                        verts(nbretri * 3 + 2).Y = yfinal
                        verts(nbretri * 3 + 2).Z = zfinal
                        verts(nbretri * 3 + 2).Color = RGB(256, 256, 256 - i * 30)
                        nbretri += 1


                        zfinal = 0
                        xfinal = i + 0.2
                        yfinal = -i

                        verts(nbretri * 3).X = xfinal
                        verts(nbretri * 3).Y = yfinal
                        verts(nbretri * 3).Z = zfinal
                        verts(nbretri * 3).Color = RGB(256, 256, 256 - i * 30)

                        zfinal = 0
                        xfinal = i + 0.2
                        yfinal = 0
                        verts(nbretri * 3 + 1).X = xfinal
                        verts(nbretri * 3 + 1).Y = yfinal
                        verts(nbretri * 3 + 1).Z = zfinal
                        verts(nbretri * 3 + 1).Color = RGB(256, 256, 256 - i * 30)

                        zfinal = 0
                        xfinal = i
                        yfinal = 0
                        verts(nbretri * 3 + 2).X = xfinal
                        verts(nbretri * 3 + 2).Y = yfinal
                        verts(nbretri * 3 + 2).Z = zfinal
                        verts(nbretri * 3 + 2).Color = RGB(256, 256, 256 - (i - 0.2) * 30)
                        nbretri += 1

                    Next i
                End If

            End If

            ' Unlock ends the write before Render binds the buffer; nbretri now holds the scene's
            ' triangle count.
            vb.Unlock()
        End Sub 'OnCreateVertexBuffer

        ''' <summary>
        ''' Resets World to identity (a rotation by zero) so the scene draws untransformed before
        ''' Render sets the robot translation. The camera sits at (0, 2, zoommanu) and aims at half
        ''' the robot's x and z on the floor, so it follows the robot at half its offset. For
        ''' example, a robot at (0.8, 0, -0.4) makes the camera aim at (0.4, 0, -0.2). The
        ''' projection uses a 45° field of view, a square aspect, near 1 and far 100.
        ''' </summary>
        Private Sub SetupMatrices()

            device.Transform.World = Matrix.RotationAxis(New Vector3(1, 0, 0), 0.0F)
            device.Transform.View = Matrix.LookAtLH(New Vector3(0, 2, zoommanu), New Vector3(aspix / 2, 0, aspiz / 2), New Vector3(0, 1, 0))
            device.Transform.Projection = Matrix.PerspectiveFovLH(Math.PI / 4, 1.0F, 1.0F, 100.0F)
        End Sub 'SetupMatrices

        ''' <summary>
        ''' Draws one frame: the scene first, then one step of the command in Form1.Label4. It then
        ''' applies the layout's limits and sensor labels and draws the robot at its new position.
        ''' Main's loop and OnPaint both call it, and it does nothing while pause is set. Each call
        ''' moves the robot by a fixed amount, so its speed on screen depends on how often Render
        ''' runs.
        ''' </summary>
        Private Sub Render()
            If pause Then
                Return
            End If
            ' Colour and depth are cleared every frame, depth to 1.0, the far value, so nothing of
            ' the previous frame carries over.
            device.Clear(ClearFlags.Target Or ClearFlags.ZBuffer, Color.Gray, 1.0F, 0)
            device.BeginScene()
            SetupLights()
            SetupMatrices()
            'patrons fixes



            '1° Base de repère sur le sol
            device.SetStreamSource(0, Me.vertexBuffer, 0)
            device.VertexFormat = Direct3D.VertexFormats.Diffuse Or Direct3D.VertexFormats.Position
            ' Draws nbretri scene triangles from vertex 0 with the identity world matrix.
            device.DrawPrimitives(PrimitiveType.TriangleList, 0, Me.nbretri)

            'gestion des mvt aspirateur:

            Dim vitessedeplacement As Single = 0.005 * Dialog1.HScrollBar1.Value
            ' Step length is 0.005 world units per scroll-bar unit. A value of 10 moves the robot
            ' 0.05 per Render call, so about 19 calls carry it from the centre to the 0.94 clamp.
            Dim start As Integer = My.Computer.Clock.TickCount

            'deplacement selon algo

            Do While IsTimeUp(start, 0)
            Loop

            ' Straight moves step along the heading. Rotation commands turn it by 90° or 15° and
            ' write "Rotation_effectuée" to Label9 and Label5. A turn is applied again on every
            ' frame in which Label4 still holds the same text. A text with no matching case leaves
            ' position and heading unchanged.
            Select Case Form1.Label4.Text
                Case "Avance_ligne"
                    aspix += Math.Cos(anglerotaaspi) * vitessedeplacement
                    aspiz += Math.Sin(anglerotaaspi) * vitessedeplacement
                    ' Straight moves copy the heading into the spiral accumulator, so a later
                    ' spiral carries on from here.
                    anglerotaspiral = anglerotaaspi
                Case "Recul_ligne"
                    aspix -= Math.Cos(anglerotaaspi) * vitessedeplacement
                    aspiz -= Math.Sin(anglerotaaspi) * vitessedeplacement
                    anglerotaspiral = anglerotaaspi
                Case "Rotation+90°"
                    anglerotaaspi += Math.PI / 2
                    Form1.Label9.Text = "Rotation_effectuée"
                    Form1.Label5.Text = "Rotation_effectuée"
                    anglerotaspiral = anglerotaaspi
                Case "Rotation-90°"
                    anglerotaaspi -= Math.PI / 2
                    Form1.Label9.Text = "Rotation_effectuée"
                    Form1.Label5.Text = "Rotation_effectuée"
                    anglerotaspiral = anglerotaaspi
                Case "Rotation+15°"
                    anglerotaaspi += Math.PI / 12
                    Form1.Label9.Text = "Rotation_effectuée"
                    Form1.Label5.Text = "Rotation_effectuée"
                    anglerotaspiral = anglerotaaspi
                Case "Rotation-15°"
                    anglerotaaspi -= Math.PI / 12
                    Form1.Label9.Text = "Rotation_effectuée"
                    Form1.Label5.Text = "Rotation_effectuée"
                    anglerotaspiral = anglerotaaspi
                Case "Spirale+"
                    aspix += Math.Cos(anglerotaaspi) * vitessedeplacement
                    aspiz += Math.Sin(anglerotaaspi) * vitessedeplacement
                    ' Each frame adds π/30 and divides by 1.001, so the turn per frame is (π/30 -
                    ' 0.001·a)/1.001 for accumulated angle a. At a = 0 that is about 0.1046 rad,
                    ' and at a = 50 about 0.0547. The turn shrinks as a grows, so the path opens
                    ' into a widening spiral. The wrap below acts on anglerotaaspi, not on this
                    ' accumulator.
                    anglerotaspiral = (anglerotaspiral + Math.PI / 30) / 1.001
                    anglerotaaspi = anglerotaspiral
                Case "Spirale-"
                    aspix += Math.Cos(anglerotaaspi) * vitessedeplacement
                    aspiz += Math.Sin(anglerotaaspi) * vitessedeplacement
                    ' Mirror of Spirale+: the accumulator grows negative and its turn per frame
                    ' shrinks in size in the same way.
                    anglerotaspiral = (anglerotaspiral - Math.PI / 30) / 1.001
                    anglerotaaspi = anglerotaspiral
                Case ""
                    anglerotaspiral = anglerotaaspi
            End Select
            ' Subtracts or adds 2π at most once per frame; cos and sin do not change, so movement
            ' and the sensor tests below are unaffected.
            If anglerotaaspi > Math.PI * 2 Then anglerotaaspi -= Math.PI * 2
            If anglerotaaspi < -Math.PI * 2 Then anglerotaaspi += Math.PI * 2

            'Fonctionnement des capteurs pour la gestion des obstacles
            If Dialog1.ComboBox1.Text = "Pièce en L" Or Dialog1.ComboBox1.Text = "Pièce rectangulaire" Or Dialog1.ComboBox1.Text = "Pièce avec escalier" Then
                ' With the robot's rim 0.05 from its centre, the 0.94 clamp stops it with the rim
                ' at 0.99, inside the walls at ±1. When clamped, cos ≥ 0 means the robot was
                ' heading towards +x. Then |sin| < 0.707, about sin 45°, puts the wall ahead, and
                ' a larger |sin| puts it at a side. For a heading away from the wall no test
                ' matches, and Label5 keeps its old text. For example, heading π/2 at x = 0.94
                ' gives sin = 1, so the label is "Mur_à_droite".
                If aspix > 0.94 Then
                    aspix = 0.94
                    If Math.Cos(anglerotaaspi) >= 0 And Math.Abs(Math.Sin(anglerotaaspi)) < 0.707 Then Form1.Label5.Text = "Mur_devant"
                    If Math.Cos(anglerotaaspi) >= 0 And Math.Sin(anglerotaaspi) >= 0.707 Then Form1.Label5.Text = "Mur_à_droite"
                    If Math.Cos(anglerotaaspi) >= 0 And Math.Sin(anglerotaaspi) <= -0.707 Then Form1.Label5.Text = "Mur_à_gauche"
                End If
                ' Same tests for the wall at x = -1. Here cos ≤ 0 means heading towards it, and
                ' the side names swap.
                If aspix < -0.94 Then
                    aspix = -0.94
                    If Math.Cos(anglerotaaspi) <= 0 And Math.Abs(Math.Sin(anglerotaaspi)) < 0.707 Then Form1.Label5.Text = "Mur_devant"
                    If Math.Cos(anglerotaaspi) <= 0 And Math.Sin(anglerotaaspi) >= 0.707 Then Form1.Label5.Text = "Mur_à_gauche"
                    If Math.Cos(anglerotaaspi) <= 0 And Math.Sin(anglerotaaspi) <= -0.707 Then Form1.Label5.Text = "Mur_à_droite"
                End If
                ' Wall at z = 1: sin ≥ 0 means heading towards it, and a heading near +x (cos ≥
                ' 0.707) has this wall on its left.
                If aspiz > 0.94 Then
                    aspiz = 0.94
                    If Math.Sin(anglerotaaspi) >= 0 And Math.Abs(Math.Cos(anglerotaaspi)) < 0.707 Then Form1.Label5.Text = "Mur_devant"
                    If Math.Sin(anglerotaaspi) >= 0 And Math.Cos(anglerotaaspi) >= 0.707 Then Form1.Label5.Text = "Mur_à_gauche"
                    If Math.Sin(anglerotaaspi) >= 0 And Math.Cos(anglerotaaspi) <= -0.707 Then Form1.Label5.Text = "Mur_à_droite"
                End If
                ' Wall at z = -1: sin ≤ 0 means heading towards it, and a heading near +x has this
                ' wall on its right.
                If aspiz < -0.94 Then
                    aspiz = -0.94
                    If Math.Sin(anglerotaaspi) <= 0 And Math.Abs(Math.Cos(anglerotaaspi)) < 0.707 Then Form1.Label5.Text = "Mur_devant"
                    If Math.Sin(anglerotaaspi) <= 0 And Math.Cos(anglerotaaspi) >= 0.707 Then Form1.Label5.Text = "Mur_à_droite"
                    If Math.Sin(anglerotaaspi) <= 0 And Math.Cos(anglerotaaspi) <= -0.707 Then Form1.Label5.Text = "Mur_à_gauche"
                End If


                ' Wall labels switch to their "/" form only when the robot is within 0.93 on both
                ' axes, 0.01 inside the clamp line. A robot resting against a wall at 0.94
                ' therefore keeps its label.
                If aspiz > -0.93 And aspiz < 0.93 And aspix < 0.93 And aspix > -0.93 Then
                    If Form1.Label5.Text = "Mur_à_gauche" Then Form1.Label5.Text = "/Mur_à_gauche"
                    If Form1.Label5.Text = "Mur_à_droite" Then Form1.Label5.Text = "/Mur_à_droite"
                    If Form1.Label5.Text = "Mur_devant" Then Form1.Label5.Text = "/Mur_devant"
                End If

                If Dialog1.ComboBox1.Text = "Pièce en L" Then
                    ' In the L room the robot is kept out of x > 0.14, z < 0.04, next to the
                    ' floorless quarter. It is pushed back along the axis it has entered less. For
                    ' example, at x = 0.16, z = 0.00 the x depth is 0.02 and the z depth 0.04, so
                    ' x snaps to 0.14 and the +x heading labels apply.
                    If aspix > 0.14 And aspiz < 0.04 Then
                        If Math.Abs(aspix - 0.14) < Math.Abs(aspiz - 0.04) Then
                            aspix = 0.14
                            If Math.Cos(anglerotaaspi) >= 0 And Math.Abs(Math.Sin(anglerotaaspi)) < 0.707 Then Form1.Label5.Text = "Mur_devant"
                            If Math.Cos(anglerotaaspi) >= 0 And Math.Sin(anglerotaaspi) >= 0.707 Then Form1.Label5.Text = "Mur_à_droite"
                            If Math.Cos(anglerotaaspi) >= 0 And Math.Sin(anglerotaaspi) <= -0.707 Then Form1.Label5.Text = "Mur_à_gauche"
                        Else
                            ' The z snap uses the same labels as the z = -1 wall, since sin ≤ 0
                            ' means the robot was heading across this edge into the cut-out.
                            aspiz = 0.04
                            If Math.Sin(anglerotaaspi) <= 0 And Math.Abs(Math.Cos(anglerotaaspi)) < 0.707 Then Form1.Label5.Text = "Mur_devant"
                            If Math.Sin(anglerotaaspi) <= 0 And Math.Cos(anglerotaaspi) >= 0.707 Then Form1.Label5.Text = "Mur_à_droite"
                            If Math.Sin(anglerotaaspi) <= 0 And Math.Cos(anglerotaaspi) <= -0.707 Then Form1.Label5.Text = "Mur_à_gauche"
                        End If
                    End If
                End If
                ' In the stair room the cut-out is not blocked. Entering x > 0.14, z < 0.04 only
                ' sets "Détection_dénivelé". Going further in, to x > 0.2 and z < 0, carries the
                ' robot on in +x by twice its step each frame and sets y to the tread below it.
                If Dialog1.ComboBox1.Text = "Pièce avec escalier" Then

                    If aspix > 0.14 And aspiz < 0.04 Then
                        Form1.Label5.Text = "Détection_dénivelé"
                        If aspix > 0.2 And aspiz < 0 Then
                            aspix += 2 * vitessedeplacement
                            ' The drop comes in whole 0.2 steps. At x = 0.5, (0.5 - 0.05)·5 = 2.25
                            ' truncates to 2, which gives y = -0.4, the tread spanning x = 0.4 to
                            ' 0.6.
                            aspiy = -Math.Truncate((aspix - 0.05) * 5) * 0.2
                            ' Keeps the robot at least 0.06 on the negative-z side of the z = 0
                            ' face while it is on the stairs.
                            If aspiz > -0.06 Then aspiz = -0.06
                        End If
                    Else
                        ' Outside that quarter the detection label changes to its "/" form, but
                        ' only if it is still the current text.
                        If Form1.Label5.Text = "Détection_dénivelé" Then
                            Form1.Label5.Text = "/Détection_dénivelé"
                        End If
                    End If
                End If
            End If

            ' The platform has no walls, and the robot may pass the floor edge at ±1 up to ±1.14.
            ' Between 0.94 and 1 it only reports "Détection_dénivelé". Beyond 1 it slides outward
            ' by twice its step each frame and drops to y = -1.5, the bottom of the platform
            ' sides. These clamps run before the slide, so the next frame pulls it back to ±1.14.
            If Dialog1.ComboBox1.Text = "Plateforme" Then
                If aspix > 1.14 Then aspix = 1.14
                If aspix < -1.14 Then aspix = -1.14
                If aspiz > 1.14 Then aspiz = 1.14
                If aspiz < -1.14 Then aspiz = -1.14

                If aspix > 0.94 Then
                    Form1.Label5.Text = "Détection_dénivelé"
                End If
                If aspix < -0.94 Then
                    Form1.Label5.Text = "Détection_dénivelé"
                End If
                If aspiz > 0.94 Then
                    Form1.Label5.Text = "Détection_dénivelé"
                End If
                If aspiz < -0.94 Then
                    Form1.Label5.Text = "Détection_dénivelé"
                End If

                ' The same 0.93 band as in the rooms changes the label to its "/" form only well
                ' inside the edge.
                If aspiz > -0.93 And aspiz < 0.93 And aspix < 0.93 And aspix > -0.93 Then
                    If Form1.Label5.Text = "Détection_dénivelé" Then Form1.Label5.Text = "/Détection_dénivelé"
                End If
                If aspix > 1 Then
                    aspix += 2 * vitessedeplacement
                    aspiy = -1.5
                End If
                If aspix < -1 Then
                    aspix -= 2 * vitessedeplacement
                    aspiy = -1.5
                End If
                If aspiz > 1 Then
                    aspiz += 2 * vitessedeplacement
                    aspiy = -1.5
                End If
                If aspiz < -1 Then
                    aspiz -= 2 * vitessedeplacement
                    aspiy = -1.5
                End If
            End If

            ' The translation moves the robot model from the origin to its position; SetupMatrices
            ' resets World to identity at the start of the next frame.
            device.Transform.World = Matrix.Translation(New Vector3(aspix, aspiy, aspiz))

            device.SetStreamSource(0, Me.vertexBuffer2, 0)
            device.VertexFormat = Direct3D.VertexFormats.Diffuse Or Direct3D.VertexFormats.Position
            ' Draws the robot's nbretri2 triangles, 36 after a fill, with the translated world
            ' matrix.
            device.DrawPrimitives(PrimitiveType.TriangleList, 0, Me.nbretri2)

            device.EndScene()
            ' Present shows the back buffer in the window. With SwapEffect.Discard its contents
            ' are undefined afterwards, and the Clear at the start of each frame covers that.
            device.Present()
        End Sub 'Render

        ''' <summary>
        ''' Repaints go through the same frame routine, so each paint also moves the robot one step.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Render()
        End Sub 'OnPaint

        ''' <summary>
        ''' Reports whether fewer than seconds·1000 milliseconds have passed since startTicks. Both
        ''' tick values are shifted by -Integer.MinValue, which is 2^31, into unsigned range, so
        ''' values on either side of zero still compare in order. For example, start 1000 and now
        ''' 1500 become 2147484648 and 2147485148, which gives elapsed = 500. When the current value
        ''' is smaller, elapsed is computed across the unsigned wrap.
        ''' </summary>
        Private Function IsTimeUp(ByVal startTicks As Integer, ByVal seconds As Integer) As Boolean
            Dim startTime As UInteger = CUInt(CLng(startTicks) - Integer.MinValue)
            Dim currentTime As UInteger = CUInt(CLng(My.Computer.Clock.TickCount) - Integer.MinValue)
            Dim elapsed As UInteger

            If startTime <= currentTime Then
                elapsed = currentTime - startTime
            Else
                elapsed = UInteger.MaxValue - (startTime - currentTime)
            End If
            ' The limit is seconds times 1000; Render passes 0 seconds, which makes the limit 0
            ' ms.
            Return CInt(elapsed) < seconds * 1000
        End Function 'IsTimeUp

        ''' <summary>
        ''' Key characters act directly on the shared fields. Lowercase z/w and s/q, plus uppercase
        ''' S/Q, whose codes equal Keys.S and Keys.Q, shift the robot by 0.02. Uppercase Z and W,
        ''' whose codes equal Keys.Z and Keys.W, zoom the camera. These shifts skip the clamps until
        ''' the next Render applies them.
        ''' </summary>
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            ' Closing the form raises FormClosed, which resets the run, and disposes it, which
            ' ends the loop in Main, which runs only while frame.Created is true.
            If Asc(e.KeyChar) = Keys.Escape Then
                Close()
            End If

            ' Lowercase z moves the robot towards +z, the back wall, and lowercase w moves it
            ' towards -z.
            If Asc(e.KeyChar) = Asc("z"c) Then
                aspiz = aspiz + 0.02
            End If
            If Asc(e.KeyChar) = Asc("w"c) Then
                aspiz = aspiz - 0.02
            End If
            ' zoommanu is normally negative, so multiplying by 1.05 moves the camera back (-2
            ' becomes -2.1), and dividing brings it closer.
            If Asc(e.KeyChar) = Keys.Z Then
                zoommanu = zoommanu * 1.05
            End If
            If Asc(e.KeyChar) = Keys.W Then
                zoommanu = zoommanu / 1.05
            End If

            If Asc(e.KeyChar) = Asc("s"c) Or Asc(e.KeyChar) = Keys.S Then
                aspix = aspix + 0.02
            End If
            If Asc(e.KeyChar) = Asc("q"c) Or Asc(e.KeyChar) = Keys.Q Then
                aspix = aspix - 0.02
            End If

        End Sub 'OnKeyPress


        ''' <summary>
        ''' Runs at the start of every scene, before SetupMatrices, and sets the material, light
        ''' slot 0 and the ambient colour on the device.
        ''' </summary>
        Private Sub SetupLights()
            Dim yellow As Color = Color.Yellow
            Dim material As New Material()
            material.Diffuse = yellow
            material.Ambient = yellow
            device.Material = material

            Dim light As Integer
            light = 0

            device.Lights(light).Type = LightType.Directional
            device.Lights(light).Diffuse = Color.White
            device.Lights(light).Direction = New Vector3(1.0F, 1.0F, 1.0F)
            device.Lights(light).Enabled = True

            ' FromArgb with one Integer reads it as ARGB, so &H202020 is a dark grey whose alpha
            ' byte is 0.
            device.RenderState.Ambient = System.Drawing.Color.FromArgb(&H202020)

            Return
        End Sub 'SetupLights

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            ' Visual Basic evaluates both comparisons before Or, so pause is true when the window
            ' is minimized or not visible. Main keeps pumping messages meanwhile, but Render
            ' returns early, which also freezes the robot.
            pause = FormWindowState.Minimized = WindowState Or Me.Visible = False
        End Sub 'OnResize

        ''' <summary>
        ''' Initializes Direct3D, shows the form and sets Dialog1.Tag to "visio". It then draws
        ''' frames and pumps messages until the form is disposed. Each loop pass draws one frame, so
        ''' the frame rate and the robot's speed both follow how fast this loop spins.
        ''' </summary>
        Public Shared Sub Main()
            ' The default instance, so that Form1's visionneuse.Close() reaches this viewer.
            Dim frame As visionneuse = My.Forms.visionneuse

            ' initialise Direct3D
            If Not frame.InitializeGraphics() Then
                ' Without a device the form is never shown and Main ends here.
                MessageBox.Show("L'initialisation de directX echouée : installer une version récente de directX9 sur le PC.")
                Return
            End If

            frame.Show()

            ' Tag is set only after graphics have started; FormClosed sets it back to an empty
            ' string.
            Dialog1.Tag = "visio"

            ' While frame has not been disposed

            While frame.Created

                ' Render runs on every pass even while paused, but then returns at once without
                ' drawing.
                frame.Render()

                ' Pump messages

                Application.DoEvents()
                ' Tag is rewritten to "ok" after every message pump while the window still exists.
                My.Forms.visionneuse.Tag = "ok"
            End While
        End Sub 'Main

        ''' <summary>
        ''' On close, returns the other forms to their idle state. It clears Dialog1.Tag, resets
        ''' Form1's labels and Timer1, greys six Dialog1 buttons, hides the dialog and zeroes
        ''' Form1.derniereetape.
        ''' </summary>
        Private Sub visionneuse_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
            Dialog1.Tag = ""
            Form1.Label5.Text = "=0"
            Dialog1.Button1.BackColor = Color.Gray
            Dialog1.Button3.BackColor = Color.Gray
            Dialog1.Button2.BackColor = Color.Gray
            Dialog1.Button4.BackColor = Color.Gray
            Dialog1.Button5.BackColor = Color.Gray
            Dialog1.Button6.BackColor = Color.Gray
            Dialog1.Hide()
            Form1.Label6.Text = "/Marche"

            Form1.Timer1.Stop()
            ' The combo box comes back so a layout can be picked; the scene buffer reads that
            ' choice only when it is filled on a new device.
            Dialog1.ComboBox1.Show()
            Dialog1.ControlBox = True
            Form1.derniereetape = 0


        End Sub

        ''' <summary>
        ''' A left press starts a zoom drag and stores the press Y.
        ''' </summary>
        Private Sub visionneuse_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                cliczoomencours = True
                valzoominit = e.Y
            End If
        End Sub

        Private Sub visionneuse_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
            If cliczoomencours Then
                ' Every move event applies the offset from the press point, not from the last
                ' move. Held 150 pixels below the press, each event subtracts 0.1, moving the
                ' camera back; dragging upward moves it forward. The zoom rate therefore grows
                ' with the number of move events.
                zoommanu -= (e.Y - valzoominit) / 1500
            End If
        End Sub

        Private Sub visionneuse_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
            ' Any button release ends a zoom drag, whichever button was pressed.
            If clicencours Then clicencours = False
            If cliczoomencours Then cliczoomencours = False
        End Sub


        Private Sub visionneuse_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        End Sub
    End Class
End Namespace
