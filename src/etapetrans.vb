''' <summary>
''' Value type pairing a text with a position, whose x and y are both Single.
''' </summary>
Public Structure etapetrans
    Public x, y As Single
    Public texte As String
End Structure
