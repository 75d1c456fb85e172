' Stand-in for the Windows scripting runtime's Scripting.FileSystemObject, which exists only on
' Windows: the members that Form1.Button5_Click calls through CreateObject. Form1 never closes
' the file, so each write goes to the disk at once. The text is UTF-8, the form in which Mono
' hands GetPrivateProfileStringA's ANSI strings over, and lines end with CR LF, as on Windows.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Scripting

    <ProgId("Scripting.FileSystemObject")> _
    Public Class FileSystemObject

        Public Function CreateTextFile(ByVal chemin As String, ByVal ecraser As Boolean) As TextStream
            If File.Exists(chemin) And Not ecraser Then Throw New IOException(chemin & " existe déjà.")
            File.WriteAllText(chemin, "")
            Return New TextStream(chemin)
        End Function

    End Class

    Public Class TextStream
        Private ReadOnly chemin As String

        Friend Sub New(ByVal chemin As String)
            Me.chemin = chemin
        End Sub

        Public Sub Write(ByVal texte As String)
            File.AppendAllText(chemin, texte)
        End Sub

        Public Sub WriteLine(ByVal texte As String)
            File.AppendAllText(chemin, texte & vbCrLf)
        End Sub

    End Class

End Namespace
