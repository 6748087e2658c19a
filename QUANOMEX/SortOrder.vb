''' <summary>
''' Names the two directions a sort can run in, ascending or descending.
''' </summary>
Public Enum SortOrder
   Ascending
   Descending
End Enum
