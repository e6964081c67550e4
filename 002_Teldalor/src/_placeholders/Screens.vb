' TEMPORARY placeholder (issue 5 replaces it)
Public Class MenuItem
    Inherits UserControl
End Class
Public Class BGDataCondition
    Inherits UserControl
End Class
Public Class UC_ClearMeterRecord
    Inherits UserControl
End Class
