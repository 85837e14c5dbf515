' Byte-sized kinds of filter field: StandardLookup, Custom and AdvancedLookup.
Namespace FilterEngines
Public Enum FilterFieldTypeEnum As Byte
  StandardLookup
  Custom
  AdvancedLookup
End Enum
End Namespace
