''' <summary>
''' Byte-sized directions: single steps at 0 to 3, extremes Top through RightMost at 10 to 13.
''' </summary>
Public Enum DirectionEnum As Byte
  Up
  Down
  Left
  Right
  Top = 10
  Bottom
  LeftMost
  RightMost
End Enum
