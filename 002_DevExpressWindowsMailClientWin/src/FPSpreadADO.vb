''' <summary>
''' Holds enumerations naming row or column sorting, a delete-row action, and ascending or
''' descending key order.
''' </summary>
Public Module FPSpreadADO


  Public Enum SortByConstants
    SortByRow = 0
    SortByColumn = 1
  End Enum

  Public Enum ActionConstants
    ActionDeleteRow = 0
  End Enum

  Public Enum SortKeyOrderConstants
    SortKeyOrderAscending = 1
    SortKeyOrderDescending = 2
  End Enum

End Module
