' Stand-in for Managed DirectX 9 (namespace Microsoft.DirectX.Direct3D), which exists only on
' Windows: only the types and members that visionneuse uses. The device draws nothing: Clear
' paints the window in the given colour and Present waits one refresh of a 60 Hz display, as a
' windowed device does. Vertex buffers keep their vertices in an array of the vertex type, which
' Lock hands out. Nothing throws and no event is raised, since no device is ever lost.
Imports System.Drawing

Namespace Microsoft.DirectX.Direct3D

    Public Enum DeviceType
        Hardware = 1
    End Enum

    <System.Flags()> Public Enum CreateFlags
        SoftwareVertexProcessing = &H20
    End Enum

    Public Enum SwapEffect
        Discard = 1
    End Enum

    Public Enum DepthFormat
        D16 = 80
    End Enum

    Public Enum Cull
        None = 1
    End Enum

    Public Enum Pool
        [Default] = 0
    End Enum

    <System.Flags()> Public Enum VertexFormats
        Position = &H2
        Diffuse = &H40
    End Enum

    <System.Flags()> Public Enum ClearFlags
        Target = 1
        ZBuffer = 2
    End Enum

    Public Enum PrimitiveType
        TriangleList = 4
    End Enum

    Public Enum LightType
        Directional = 3
    End Enum

    Public Class PresentParameters
        Public Windowed As Boolean
        Public SwapEffect As SwapEffect
        Public EnableAutoDepthStencil As Boolean
        Public AutoDepthStencilFormat As DepthFormat
    End Class

    Public Class CustomVertex
        Public Structure PositionColored
            Public X, Y, Z As Single
            Public Color As Integer
        End Structure
    End Class

    Public Structure Material
        Public Diffuse, Ambient As Color
    End Structure

    Public Class Light
        Public Type As LightType
        Public Diffuse As Color
        Public Direction As Vector3
        Public Enabled As Boolean
    End Class

    Public Class Lights
        Private ReadOnly liste As New System.Collections.Generic.Dictionary(Of Integer, Light)

        Default Public ReadOnly Property Item(ByVal index As Integer) As Light
            Get
                If Not liste.ContainsKey(index) Then liste(index) = New Light()
                Return liste(index)
            End Get
        End Property
    End Class

    Public Class RenderStates
        Public CullMode As Cull
        Public Lighting As Boolean
        Public ZBufferEnable As Boolean
        Public Ambient As Color
    End Class

    Public Class Transforms
        Public World, View, Projection As Matrix
    End Class

    Public Class Texture
    End Class

    Public Class VertexBuffer
        Private ReadOnly sommets As System.Array

        Public Event Created As System.EventHandler

        Public Sub New(ByVal typeSommet As System.Type, ByVal nombre As Integer, ByVal device As Device, ByVal usage As Integer, ByVal format As VertexFormats, ByVal pool As Pool)
            sommets = System.Array.CreateInstance(typeSommet, nombre)
        End Sub

        ''' <summary>
        ''' Lock ignores the start offset and the flags and hands out the whole array every time,
        ''' unlike Managed DirectX, where the offset and the lock flags choose what is locked and
        ''' how.
        ''' </summary>
        Public Function Lock(ByVal debut As Integer, ByVal flags As Integer) As Object
            Return sommets
        End Function

        Public Sub Unlock()
        End Sub
    End Class

    Public Class Device
        Private ReadOnly fenetre As System.Windows.Forms.Control
        Public ReadOnly RenderState As New RenderStates()
        Public ReadOnly Transform As New Transforms()
        Public ReadOnly Lights As New Lights()
        Public Material As Material
        Public VertexFormat As VertexFormats

        Public Event DeviceReset As System.EventHandler

        ''' <summary>
        ''' The adapter, device type, creation flags and present parameters are all ignored here,
        ''' whereas Managed DirectX creates the device from them.
        ''' </summary>
        Public Sub New(ByVal adaptateur As Integer, ByVal type As DeviceType, ByVal fenetre As System.Windows.Forms.Control, ByVal flags As CreateFlags, ByVal parametres As PresentParameters())
            Me.fenetre = fenetre
        End Sub

        Public Sub Clear(ByVal flags As ClearFlags, ByVal couleur As Color, ByVal profondeur As Single, ByVal stencil As Integer)
            fenetre.BackColor = couleur
        End Sub

        Public Sub BeginScene()
        End Sub

        Public Sub EndScene()
        End Sub

        Public Sub SetStreamSource(ByVal flux As Integer, ByVal tampon As VertexBuffer, ByVal decalage As Integer)
        End Sub

        Public Sub DrawPrimitives(ByVal type As PrimitiveType, ByVal debut As Integer, ByVal nombre As Integer)
        End Sub

        Public Sub Present()
            System.Threading.Thread.Sleep(16)
        End Sub
    End Class

End Namespace
