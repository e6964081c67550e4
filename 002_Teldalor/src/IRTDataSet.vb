''' <summary>
''' The data set IRT_ReportViewerForm's designer binds the thermometer report to: the chart image
''' and the reading list, with the tables and columns ThermoPrintReport fills. LoadData replaces it
''' with the print screen's own data set, which must use the same table names.
''' </summary>
Public Class IRTDataSet
    Inherits DataSet

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "IRTDataSet"

        ' One row whose img cell holds the chart image bytes.
        Me.Tables.Add("Images_IRT")
        Me.Tables("Images_IRT").Columns.Add("img", GetType(Byte()))

        ' One row per reading, every cell already formatted as text.
        Me.Tables.Add("IRTDataResult")
        For Each column As String In New String() {"MR_Date", "MR_Time", "MR_Value1", "MR_Note"}
            Me.Tables("IRTDataResult").Columns.Add(column, GetType(String))
        Next
    End Sub
End Class
