' Stand-in for Managed DirectX 9 (namespace Microsoft.DirectX), which exists only on Windows:
' only the types and members that visionneuse uses. The matrices are computed as Direct3D
' documents them (left-handed, row vectors), but nothing reads them back.
Namespace Microsoft.DirectX

    Public Class DirectXException
        Inherits System.Exception
    End Class

    Public Structure Vector3
        Public X, Y, Z As Single

        Public Sub New(ByVal valueX As Single, ByVal valueY As Single, ByVal valueZ As Single)
            X = valueX
            Y = valueY
            Z = valueZ
        End Sub

        ''' <summary>
        ''' Friend here, whereas in Managed DirectX Normalize, Dot and Cross are public shared
        ''' members of Vector3.
        ''' </summary>
        Friend Shared Function Normalize(ByVal v As Vector3) As Vector3
            Dim longueur As Single = CSng(Math.Sqrt(Dot(v, v)))
            If longueur = 0 Then Return v
            Return New Vector3(v.X / longueur, v.Y / longueur, v.Z / longueur)
        End Function

        Friend Shared Function Dot(ByVal a As Vector3, ByVal b As Vector3) As Single
            Return a.X * b.X + a.Y * b.Y + a.Z * b.Z
        End Function

        Friend Shared Function Cross(ByVal a As Vector3, ByVal b As Vector3) As Vector3
            Return New Vector3(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X)
        End Function
    End Structure

    Public Structure Matrix
        Public M11, M12, M13, M14, M21, M22, M23, M24, M31, M32, M33, M34, M41, M42, M43, M44 As Single

        ''' <summary>
        ''' Private here, unlike Managed DirectX, where Matrix.Identity is a public shared property.
        ''' </summary>
        Private Shared Function Identity() As Matrix
            Dim m As New Matrix()
            m.M11 = 1 : m.M22 = 1 : m.M33 = 1 : m.M44 = 1
            Return m
        End Function

        Public Shared Function Translation(ByVal v As Vector3) As Matrix
            Dim m As Matrix = Identity()
            m.M41 = v.X : m.M42 = v.Y : m.M43 = v.Z
            Return m
        End Function

        Public Shared Function RotationAxis(ByVal axe As Vector3, ByVal angle As Single) As Matrix
            Dim a As Vector3 = Vector3.Normalize(axe)
            Dim c As Single = CSng(Math.Cos(angle)), s As Single = CSng(Math.Sin(angle)), t As Single = 1 - c
            Dim m As Matrix = Identity()
            m.M11 = t * a.X * a.X + c : m.M12 = t * a.X * a.Y + s * a.Z : m.M13 = t * a.X * a.Z - s * a.Y
            m.M21 = t * a.X * a.Y - s * a.Z : m.M22 = t * a.Y * a.Y + c : m.M23 = t * a.Y * a.Z + s * a.X
            m.M31 = t * a.X * a.Z + s * a.Y : m.M32 = t * a.Y * a.Z - s * a.X : m.M33 = t * a.Z * a.Z + c
            Return m
        End Function

        Public Shared Function LookAtLH(ByVal oeil As Vector3, ByVal cible As Vector3, ByVal haut As Vector3) As Matrix
            Dim z As Vector3 = Vector3.Normalize(New Vector3(cible.X - oeil.X, cible.Y - oeil.Y, cible.Z - oeil.Z))
            Dim x As Vector3 = Vector3.Normalize(Vector3.Cross(haut, z))
            Dim y As Vector3 = Vector3.Cross(z, x)
            Dim m As Matrix = Identity()
            m.M11 = x.X : m.M12 = y.X : m.M13 = z.X
            m.M21 = x.Y : m.M22 = y.Y : m.M23 = z.Y
            m.M31 = x.Z : m.M32 = y.Z : m.M33 = z.Z
            m.M41 = -Vector3.Dot(x, oeil) : m.M42 = -Vector3.Dot(y, oeil) : m.M43 = -Vector3.Dot(z, oeil)
            Return m
        End Function

        Public Shared Function PerspectiveFovLH(ByVal champ As Single, ByVal rapport As Single, ByVal proche As Single, ByVal loin As Single) As Matrix
            Dim m As New Matrix()
            m.M22 = CSng(1 / Math.Tan(champ / 2))
            m.M11 = m.M22 / rapport
            m.M33 = loin / (loin - proche)
            m.M34 = 1
            m.M43 = -proche * loin / (loin - proche)
            Return m
        End Function
    End Structure

End Namespace
