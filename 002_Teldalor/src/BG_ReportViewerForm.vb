' Shows a glucose report in a ReportViewer form, built from a parameter table and a result DataSet
' that are handed in at construction. The constructor sets a localized caption and keeps both
' inputs in fields; nothing is read from them until LoadData runs. LoadData turns each row of the
' parameter table into a fixed set of named report parameters and pushes them into the local
' report. It then binds the result DataSet to the two binding sources and refreshes the viewer.
' The Load handler only refreshes, so parameter values and bound data come from LoadData.
Imports Microsoft.Reporting.WinForms
Public Class BG_ReportViewerForm

    ''' <summary>
    ''' Starts as an empty table and is replaced by the constructor's argument; LoadData reads its
    ''' rows and looks up columns by name.
    ''' </summary>
    Dim dt As New DataTable
    ''' <summary>
    ''' Result DataSet given to the constructor; LoadData makes it the data source of both binding
    ''' sources.
    ''' </summary>
    Dim _dsResult As New DataSet

    ''' <summary>
    ''' The caption is two localized resource strings joined by one space. The arguments are only
    ''' stored here, not checked; a Nothing table makes LoadData fail when it enumerates rows.
    ''' </summary>
    Public Sub New(ByVal d As DataTable, ByVal dsResult As DataSet)

        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        Me.Text = MainForm.Default.rm.GetString("MPShow_Glucose") & " " & MainForm.Default.rm.GetString("Report")
        dt = d
        _dsResult = dsResult
    End Sub

    ''' <summary>
    ''' This method gets called when the report viewer form is loaded.
    ''' It refreshes the report shown in the ReportViewer control.
    ''' </summary>
    Private Sub BG_ReportViewerForm_Load(ByVal sender As System.Object, _
                                              ByVal e As System.EventArgs) _
                                              Handles MyBase.Load

        ' Renders with whatever parameters and data sources are set at this moment; LoadData sets
        ' both and refreshes again.
        Me.reportViewer1.RefreshReport()


    End Sub


    ''' <summary>
    ''' Every row must contain each column named below, or the Item lookup throws before any
    ''' parameter of that row is sent. Each value goes through ToString, so the report always
    ''' receives text whatever the column type, and DBNull cells become empty text.
    ''' </summary>
    Sub LoadData()
      
        ' SetParameters runs once per row with the same names, so with several rows the last row's
        ' values are the ones the report keeps; with no rows no parameter is set, but the binding
        ' and refresh after the loop still run.
        For Each dtr As DataRow In dt.Rows
            Dim header01 As New ReportParameter("ReportTitle", dtr.Item("ReportTitle").ToString)
            Dim header02 As New ReportParameter("UserID", dtr.Item("UserID").ToString)
            Dim header03 As New ReportParameter("UserName", dtr.Item("UserName").ToString)
            Dim header04 As New ReportParameter("Birthday", dtr.Item("Birthday").ToString)
            Dim header05 As New ReportParameter("Sex", dtr.Item("Sex").ToString)
            Dim header06 As New ReportParameter("Height", dtr.Item("Height").ToString)
            Dim header07 As New ReportParameter("Weight", dtr.Item("Weight").ToString)
            Dim header08 As New ReportParameter("UTraget", dtr.Item("UTraget").ToString)
            Dim header09 As New ReportParameter("LTraget", dtr.Item("LTraget").ToString)

            Dim header10 As New ReportParameter("BG_Unit", dtr.Item("BG_Unit").ToString)

            ' Four groups follow, numbered 1 to 4, each with the same six parameters N, AVG, Max,
            ' Min, SD and P, and each is read from the column of the same name.
            Dim row001 As New ReportParameter("N1", dtr.Item("N1").ToString)
            Dim row002 As New ReportParameter("AVG1", dtr.Item("AVG1").ToString)
            Dim row003 As New ReportParameter("Max1", dtr.Item("Max1").ToString)
            Dim row004 As New ReportParameter("Min1", dtr.Item("Min1").ToString)
            Dim row005 As New ReportParameter("SD1", dtr.Item("SD1").ToString)
            Dim row006 As New ReportParameter("P1", dtr.Item("P1").ToString)

            Dim row007 As New ReportParameter("N2", dtr.Item("N2").ToString)
            Dim row008 As New ReportParameter("AVG2", dtr.Item("AVG2").ToString)
            Dim row009 As New ReportParameter("Max2", dtr.Item("Max2").ToString)
            Dim row010 As New ReportParameter("Min2", dtr.Item("Min2").ToString)
            Dim row011 As New ReportParameter("SD2", dtr.Item("SD2").ToString)
            Dim row012 As New ReportParameter("P2", dtr.Item("P2").ToString)

            Dim row013 As New ReportParameter("N3", dtr.Item("N3").ToString)
            Dim row014 As New ReportParameter("AVG3", dtr.Item("AVG3").ToString)
            Dim row015 As New ReportParameter("Max3", dtr.Item("Max3").ToString)
            Dim row016 As New ReportParameter("Min3", dtr.Item("Min3").ToString)
            Dim row017 As New ReportParameter("SD3", dtr.Item("SD3").ToString)
            Dim row018 As New ReportParameter("P3", dtr.Item("P3").ToString)

            Dim row019 As New ReportParameter("N4", dtr.Item("N4").ToString)
            Dim row020 As New ReportParameter("AVG4", dtr.Item("AVG4").ToString)
            Dim row021 As New ReportParameter("Max4", dtr.Item("Max4").ToString)
            Dim row022 As New ReportParameter("Min4", dtr.Item("Min4").ToString)
            Dim row023 As New ReportParameter("SD4", dtr.Item("SD4").ToString)
            Dim row024 As New ReportParameter("P4", dtr.Item("P4").ToString)

            ' The T-prefixed parameters are copied the same way, with parameter name equal to
            ' column name.
            Dim TID As New ReportParameter("TID", dtr.Item("TID").ToString)
            Dim TName As New ReportParameter("TName", dtr.Item("TName").ToString)
            Dim TBirthday As New ReportParameter("TBirthday", dtr.Item("TBirthday").ToString)
            Dim TSex As New ReportParameter("TSex", dtr.Item("TSex").ToString)
            Dim THeight As New ReportParameter("THeight", dtr.Item("THeight").ToString)
            Dim TWeight As New ReportParameter("TWeight", dtr.Item("TWeight").ToString)
            Dim TTarget As New ReportParameter("TTarget", dtr.Item("TTarget").ToString)
            Dim TRange As New ReportParameter("TRange", dtr.Item("TRange").ToString)
            Dim TNumber As New ReportParameter("TNumber", dtr.Item("TNumber").ToString)
            Dim TPercent As New ReportParameter("TPercent", dtr.Item("TPercent").ToString)
            Dim TMax As New ReportParameter("TMax", dtr.Item("TMax").ToString)
            Dim TMin As New ReportParameter("TMin", dtr.Item("TMin").ToString)
            Dim TAverage As New ReportParameter("TAverage", dtr.Item("TAverage").ToString)
            Dim TSD As New ReportParameter("TSD", dtr.Item("TSD").ToString)

            Dim TAll As New ReportParameter("TAll", dtr.Item("TAll").ToString)
            Dim TAboveTarget As New ReportParameter("TAboveTarget", dtr.Item("TAboveTarget").ToString)
            Dim TWithinTarget As New ReportParameter("TWithinTarget", dtr.Item("TWithinTarget").ToString)
            Dim TBelowTarget As New ReportParameter("TBelowTarget", dtr.Item("TBelowTarget").ToString)
            Dim TDate As New ReportParameter("TDate", dtr.Item("TDate").ToString)
            Dim TTime As New ReportParameter("TTime", dtr.Item("TTime").ToString)
            Dim TParameterType As New ReportParameter("TParameterType", dtr.Item("TParameterType").ToString)
            Dim TValue1 As New ReportParameter("TValue1", dtr.Item("TValue1").ToString)
            Dim TValue2 As New ReportParameter("TValue2", dtr.Item("TValue2").ToString)

            Dim TGENACPC As New ReportParameter("TGENACPC", dtr.Item("TGENACPC").ToString)
            Dim TNote As New ReportParameter("TNote", dtr.Item("TNote").ToString)
            Dim NowDate As New ReportParameter("NowDate", dtr.Item("NowDate").ToString)
            Dim NowTime As New ReportParameter("NowTime", dtr.Item("NowTime").ToString)

            ' All 61 parameters (10 header, 24 group, 27 T-prefixed and date/time) are sent in a
            ' single call, so the report receives one complete set per row.
            Me.reportViewer1.LocalReport.SetParameters(New Microsoft.Reporting.WinForms.ReportParameter() {header01, header02, header03, header04, header05, _
                                                                                                            header06, header07, header08, header09, header10, _
                                                                                                            row001, row002, row003, row004, row005, row006, _
                                                                                                            row007, row008, row009, row010, row011, row012, _
                                                                                                            row013, row014, row015, row016, row017, row018, _
                                                                                                            row019, row020, row021, row022, row023, row024, _
                                                                                                            TID, TName, TBirthday, TSex, THeight, TWeight, _
                                                                                                            TTarget, TRange, TNumber, TPercent, TMax, TMin, TAverage, _
                                                                                                            TSD, TAll, TAboveTarget, TWithinTarget, TBelowTarget, _
                                                                                                            TDate, TTime, TParameterType, TValue1, TValue2, TGENACPC, TNote, NowDate, NowTime})
        Next

        With Me
            ' Both binding sources receive the same DataSet, and this happens after the parameters
            ' are set, so the refresh below renders parameters and data together.
            Me.ImagesBindingSource.DataSource = Me._dsResult
            Me.MPDataResultBindingSource.DataSource = Me._dsResult
            Me.reportViewer1.RefreshReport()
        End With

    End Sub

End Class
