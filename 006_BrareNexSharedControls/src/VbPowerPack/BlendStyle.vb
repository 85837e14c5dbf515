' Lists four gradient blend directions, stored as Integer values zero to three.
Namespace VbPowerPack

Public Enum BlendStyle As Integer
    Horizontal = 0
    Vertical = 1
    ForwardDiagonal = 2
    BackwardDiagonal = 3
End Enum

End Namespace
