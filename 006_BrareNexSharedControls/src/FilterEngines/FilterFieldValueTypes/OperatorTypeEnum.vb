' Byte operators grouped in numeric blocks: shared at 0, s_ from 10, dn_ from 20.
Namespace FilterEngines.FilterFieldValueTypes
Public Enum OperatorTypeEnum As Byte

    Equal
    DontEqual

    s_StartsWith = 10
    s_Contains
    s_EndsWith
    s_Custom

    dn_Between = 20
    dn_Before
    dn_After
    dn_NotCaptured

End Enum
End Namespace
