' Components as bit values: Both is 1+2=3, BothWithLookupData adds 4, giving 7.
Namespace ManagerForms
Public Enum ManagerFormComponentEnum As Byte
  None
  TableColumns
  FilterFields
  FilterFieldsWithLookupData = 4
  Both = 3
  BothWithLookupData = 7
End Enum
End Namespace
