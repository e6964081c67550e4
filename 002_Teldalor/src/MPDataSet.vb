''' <summary>
''' The data set BG_ReportViewerForm's designer binds the glucose report to: the chart image and
''' the reading list, with the tables and columns BGPrintReport fills. LoadData replaces it with the
''' print screen's own data set, which must use the same table names.
''' </summary>
Public Class MPDataSet
    Inherits DataSet

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "MPDataSet"

        ' One row whose img cell holds the chart image bytes.
        Me.Tables.Add("Images")
        Me.Tables("Images").Columns.Add("img", GetType(Byte()))

        ' One row per reading, every cell already formatted as text.
        Me.Tables.Add("MPDataResult")
        For Each column As String In New String() {"MR_Date", "MR_Time", "MR_ParaType", "MR_ParaValue", "MR_SecondValue", "MR_Slot", "MR_Note"}
            Me.Tables("MPDataResult").Columns.Add(column, GetType(String))
        Next
    End Sub
End Class
