''' <summary>
''' The type of the value stored with an option's key. The "ShowTreeViewLst" option list stores an
''' assign tree's key with 1, as 040's FormServerTreeView does.
''' </summary>
Friend Enum ValueTypeEnum
    Number_Integer = 1
End Enum
