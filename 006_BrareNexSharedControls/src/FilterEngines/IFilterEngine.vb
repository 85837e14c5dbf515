Imports Syncfusion.Windows.Forms.Tools

Namespace FilterEngines
'Since I want everything to work with one form (form FilterFields.frmFilterFields), and I want
'all of the logic handled within the code files of the individual types of filter fields,
'here is an interface that will link them all together.

Friend Interface IFilterEngine
  ''' <summary>
  ''' This interface is Friend, so only this assembly can implement or call it.
  ''' </summary>
  ReadOnly Property TreeView() As TreeViewAdv
  Sub PerformApply()
  ''' <summary>
  ''' The text colour of a field of this type.
  ''' </summary>
  ReadOnly Property Item(ByVal FieldType As FilterFieldTypeEnum) As Color

End Interface
End Namespace
