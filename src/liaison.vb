''' <summary>
''' Value type holding two Integers, bloc1 and bloc2, plus a Single position and text.
''' </summary>
Public Structure liaison
    Public bloc1, bloc2 As Integer
    Public x, y As Single
    Public texte As String
End Structure
