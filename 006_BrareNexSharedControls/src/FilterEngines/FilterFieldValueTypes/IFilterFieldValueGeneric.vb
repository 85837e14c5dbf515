' Friend contract for a filter field value: two object values, an SqlDbType, its FilterField and
' self-removal.
Namespace FilterEngines.FilterFieldValueTypes
Friend Interface IFilterFieldValueGeneric

  'Properties
  Property Value1() As Object
  Property Value2() As Object
  ReadOnly Property DataType() As SqlDbType
  ReadOnly Property FilterField() As FilterField

  'Methods
  Sub RemoveMe()

End Interface
End Namespace
