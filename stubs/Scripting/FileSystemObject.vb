' Stand-in for the Windows scripting runtime's Scripting.FileSystemObject, which exists only on
' Windows: the members that Form1.Button5_Click calls through CreateObject. The text stream
' keeps what is written in a buffer until Close, which writes it out and frees the file. The
' text is UTF-8, the form in which Mono hands GetPrivateProfileStringA's ANSI strings over, and
' lines end with CR LF, as on Windows.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Scripting

    <ProgId("Scripting.FileSystemObject")> _
    Public Class FileSystemObject

        Public Function CreateTextFile(ByVal chemin As String, ByVal ecraser As Boolean) As TextStream
            If File.Exists(chemin) And Not ecraser Then Throw New IOException(chemin & " existe déjà.")
            Return New TextStream(New StreamWriter(chemin, False))
        End Function

    End Class

    Public Class TextStream
        Private ReadOnly flux As StreamWriter

        Friend Sub New(ByVal flux As StreamWriter)
            Me.flux = flux
        End Sub

        Public Sub Write(ByVal texte As String)
            flux.Write(texte)
        End Sub

        Public Sub WriteLine(ByVal texte As String)
            flux.Write(texte & vbCrLf)
        End Sub

        Public Sub Close()
            flux.Close()
        End Sub

    End Class

End Namespace
