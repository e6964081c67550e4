' Shows a thermometer report in a ReportViewer using two inputs: a DataTable whose columns become
' named report parameters, and a DataSet that feeds the report's data regions. The constructor
' only stores both inputs and sets a localized window title, so nothing is sent to the report
' until LoadData runs. LoadData copies every column of each row into a parameter of the same name.
' It then points two binding sources at the DataSet and refreshes the viewer.
Imports System.IO.Ports
Imports Microsoft.Reporting.WinForms


Public Class IRT_ReportViewerForm
    ''' <summary>
    ''' Starts as an empty table, but the constructor replaces it with the caller's table. Its rows
    ''' are read only in LoadData.
    ''' </summary>
    Private dt As DataTable = New DataTable


    ''' <summary>
    ''' Held until LoadData, where it becomes the data source of both binding sources.
    ''' </summary>
    Private _dsResult As DataSet = New DataSet

    ''' <summary>
    ''' Only stores the inputs and sets the title, so callers must call LoadData afterwards for the
    ''' report to show any values or data.
    ''' </summary>
    Public Sub New(ByVal d As DataTable, ByVal dsResult As DataSet)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = MainForm.Default.rm.GetString("Thermo") & " " & MainForm.Default.rm.GetString("Report")

        dt = d

        _dsResult = dsResult

      
    End Sub

    ''' <summary>
    ''' Re-renders the report with whatever parameters and data are set at the time it runs.
    ''' </summary>
    Private Sub IRT_ReportViewerForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        reportViewer1.RefreshReport()
    End Sub

    ''' <summary>
    ''' Every row must contain every column named below, because DataRow.Item throws if a column is
    ''' missing. A DBNull value becomes an empty string through ToString. If the table has no rows,
    ''' no parameters are set. If it has several rows, each pass overwrites the same parameters, so
    ''' the last row's values are the ones rendered.
    ''' </summary>
    Public Sub LoadData()

        For Each Row As DataRow In dt.Rows

            ' Each parameter name is identical to its column name, spellings such as UTraget and
            ' LTraget included. The report definition must declare every name, or SetParameters
            ' fails.
            Dim ReportTitle As ReportParameter = New ReportParameter("ReportTitle", Row.Item("ReportTitle").ToString)
            Dim UserID As ReportParameter = New ReportParameter("UserID", Row.Item("UserID").ToString)
            Dim UserName As ReportParameter = New ReportParameter("UserName", Row.Item("UserName").ToString)
            Dim Birthday As ReportParameter = New ReportParameter("Birthday", Row.Item("Birthday").ToString)
            Dim Sex As ReportParameter = New ReportParameter("Sex", Row.Item("Sex").ToString)
            Dim Height As ReportParameter = New ReportParameter("Height", Row.Item("Height").ToString)
            Dim Weight As ReportParameter = New ReportParameter("Weight", Row.Item("Weight").ToString)
            Dim UTraget As ReportParameter = New ReportParameter("UTraget", Row.Item("UTraget").ToString)
            Dim LTraget As ReportParameter = New ReportParameter("LTraget", Row.Item("LTraget").ToString)
            Dim BG_Unit As ReportParameter = New ReportParameter("BG_Unit", Row.Item("BG_Unit").ToString)

            ' Four groups repeat the same six fields with suffixes 1 to 4. For example, the
            ' group-2 values are read from columns N2, AVG2, Max2, Min2, SD2 and P2.
            Dim N1 As ReportParameter = New ReportParameter("N1", Row.Item("N1").ToString)
            Dim AVG1 As ReportParameter = New ReportParameter("AVG1", Row.Item("AVG1").ToString)
            Dim Max1 As ReportParameter = New ReportParameter("Max1", Row.Item("Max1").ToString)
            Dim Min1 As ReportParameter = New ReportParameter("Min1", Row.Item("Min1").ToString)
            Dim SD1 As ReportParameter = New ReportParameter("SD1", Row.Item("SD1").ToString)
            Dim P1 As ReportParameter = New ReportParameter("P1", Row.Item("P1").ToString)

            Dim N2 As ReportParameter = New ReportParameter("N2", Row.Item("N2").ToString)
            Dim AVG2 As ReportParameter = New ReportParameter("AVG2", Row.Item("AVG2").ToString)
            Dim Max2 As ReportParameter = New ReportParameter("Max2", Row.Item("Max2").ToString)
            Dim Min2 As ReportParameter = New ReportParameter("Min2", Row.Item("Min2").ToString)
            Dim SD2 As ReportParameter = New ReportParameter("SD2", Row.Item("SD2").ToString)
            Dim P2 As ReportParameter = New ReportParameter("P2", Row.Item("P2").ToString)

            Dim N3 As ReportParameter = New ReportParameter("N3", Row.Item("N3").ToString)
            Dim AVG3 As ReportParameter = New ReportParameter("AVG3", Row.Item("AVG3").ToString)
            Dim Max3 As ReportParameter = New ReportParameter("Max3", Row.Item("Max3").ToString)
            Dim Min3 As ReportParameter = New ReportParameter("Min3", Row.Item("Min3").ToString)
            Dim SD3 As ReportParameter = New ReportParameter("SD3", Row.Item("SD3").ToString)
            Dim P3 As ReportParameter = New ReportParameter("P3", Row.Item("P3").ToString)

            Dim N4 As ReportParameter = New ReportParameter("N4", Row.Item("N4").ToString)
            Dim AVG4 As ReportParameter = New ReportParameter("AVG4", Row.Item("AVG4").ToString)
            Dim Max4 As ReportParameter = New ReportParameter("Max4", Row.Item("Max4").ToString)
            Dim Min4 As ReportParameter = New ReportParameter("Min4", Row.Item("Min4").ToString)
            Dim SD4 As ReportParameter = New ReportParameter("SD4", Row.Item("SD4").ToString)
            Dim P4 As ReportParameter = New ReportParameter("P4", Row.Item("P4").ToString)

            ' These T-prefixed values are passed exactly like the others, as the row's text with
            ' no formatting or lookup.
            Dim TID As ReportParameter = New ReportParameter("TID", Row.Item("TID").ToString)
            Dim TName As ReportParameter = New ReportParameter("TName", Row.Item("TName").ToString)
            Dim TBirthday As ReportParameter = New ReportParameter("TBirthday", Row.Item("TBirthday").ToString)
            Dim TSex As ReportParameter = New ReportParameter("TSex", Row.Item("TSex").ToString)
            Dim THeight As ReportParameter = New ReportParameter("THeight", Row.Item("THeight").ToString)
            Dim TWeight As ReportParameter = New ReportParameter("TWeight", Row.Item("TWeight").ToString)
            Dim TTarget As ReportParameter = New ReportParameter("TTarget", Row.Item("TTarget").ToString)
            Dim TRange As ReportParameter = New ReportParameter("TRange", Row.Item("TRange").ToString)
            Dim TNumber As ReportParameter = New ReportParameter("TNumber", Row.Item("TNumber").ToString)
            Dim TPercent As ReportParameter = New ReportParameter("TPercent", Row.Item("TPercent").ToString)
            Dim TMax As ReportParameter = New ReportParameter("TMax", Row.Item("TMax").ToString)
            Dim TMin As ReportParameter = New ReportParameter("TMin", Row.Item("TMin").ToString)
            Dim TAverage As ReportParameter = New ReportParameter("TAverage", Row.Item("TAverage").ToString)
            Dim TSD As ReportParameter = New ReportParameter("TSD", Row.Item("TSD").ToString)
            Dim TAll As ReportParameter = New ReportParameter("TAll", Row.Item("TAll").ToString)
            Dim TAboveTarget As ReportParameter = New ReportParameter("TAboveTarget", Row.Item("TAboveTarget").ToString)
            Dim TWithinTarget As ReportParameter = New ReportParameter("TWithinTarget", Row.Item("TWithinTarget").ToString)
            Dim TBelowTarget As ReportParameter = New ReportParameter("TBelowTarget", Row.Item("TBelowTarget").ToString)
            Dim TDate As ReportParameter = New ReportParameter("TDate", Row.Item("TDate").ToString)
            Dim TTime As ReportParameter = New ReportParameter("TTime", Row.Item("TTime").ToString)
            Dim TValue As ReportParameter = New ReportParameter("TValue", Row.Item("TValue").ToString)
            Dim TNote As ReportParameter = New ReportParameter("TNote", Row.Item("TNote").ToString)

            ' The date and time shown on the report come from the row, not from the system clock.
            Dim NowDate As ReportParameter = New ReportParameter("NowDate", Row.Item("NowDate").ToString)
            Dim NowTime As ReportParameter = New ReportParameter("NowTime", Row.Item("NowTime").ToString)

           
           
            ' All parameters are sent in one call, once per row. Adding a parameter means adding a
            ' column, a variable here and an entry in this array.
            Me.reportViewer1.LocalReport.SetParameters(New ReportParameter() {ReportTitle, UserID, UserName, Birthday, Sex, Height, Weight, _
                                                                              UTraget, LTraget, BG_Unit, _
                                                                              N1, AVG1, Max1, Min1, SD1, P1, _
                                                                              N2, AVG2, Max2, Min2, SD2, P2, _
                                                                              N3, AVG3, Max3, Min3, SD3, P3, _
                                                                              N4, AVG4, Max4, Min4, SD4, P4, _
                                                                              TID, TName, TBirthday, TSex, THeight, TWeight, TTarget, TRange, _
                                                                              TNumber, TPercent, TMax, TMin, TAverage, TSD, TAll, TAboveTarget, _
                                                                              TWithinTarget, TBelowTarget, TDate, TTime, TValue, TNote, NowDate, NowTime})

        Next

      
        ' Both binding sources receive the same DataSet. Binding happens after the parameters are
        ' set so that the refresh below renders both together.
        Me.Images_IRTBindingSource.DataSource = Me._dsResult
        Me.IRTDataResultBindingSource.DataSource = Me._dsResult

        ' Without this refresh, the viewer would not show the new parameters and data.
        reportViewer1.RefreshReport()
    End Sub
End Class
