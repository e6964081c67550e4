' TEMPORARY placeholder (issue 7 replaces it)
Public Class MPDataSet
    Inherits DataSet
End Class
Public Class IRTDataSet
    Inherits DataSet
End Class
Namespace Global.Microsoft.Reporting.WinForms
    Public Class ReportViewer
        Inherits System.Windows.Forms.Control
    End Class
End Namespace
