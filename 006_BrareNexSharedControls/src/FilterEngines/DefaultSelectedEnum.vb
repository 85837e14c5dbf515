' Byte-free selection choice for filter engines: All, None or Some.
Namespace FilterEngines
Public Enum DefaultSelectedEnum
  [All]
  [None]
  [Some]
End Enum
End Namespace
