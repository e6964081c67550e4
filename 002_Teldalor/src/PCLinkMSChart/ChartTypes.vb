''' <summary>
''' The chart library's small types: the enums the screens pass to ExeQuery and TimeStyle, the
''' colour sets and the per-slot series descriptions. The drawing itself is in ChartBase.vb and
''' goes through ZedGraph.
''' </summary>
Namespace Global.PCLinkMSChart

    ''' <summary>
    ''' The measured parameter. The chart screens and the report screens name the same role
    ''' differently, so each role has two names with one value. The role follows the
    ''' measurement type code of the screens' type combo (0 glucose ... 6, 8 thermometer).
    ''' </summary>
    Public Enum LTParaEnum
        BG = 0
        BloodGlucose = 0
        KE = 1
        KETONES = 1
        CHO = 2
        CHOLESTEROL = 2
        UA = 3
        UricAcid = 3
        Create = 4
        BloodPressure = 4
        Protein = 5
        PEF = 5
        Ketone = 6
        OXYGEN = 6
        Thermo = 8
        P9 = 8
    End Enum

    ''' <summary>
    ''' The display unit. Values 0-4 follow the bit order of PublicFunction.UnitType (1 mg/dL,
    ''' 2 mmol/L, 4 umol/L, 8 g/dL, 16 %); the screens pass them as CType(0..4). The unit sets how
    ''' many decimals the axis and the point labels show.
    ''' </summary>
    Public Enum MPUnitEnum
        BloodGlucose_mg_dl = 0
        Cholesterol_mg_dl = 0
        Uric_mg_dl = 0
        BG_mmol_l = 1
        C_mmol_l = 1
        Ketones = 1
        BloodPressure = 1
        U_umol_L = 2
        PEF = 3
        OXYGEN = 4
        mmHg = 5
        KPa = 6
        Celsius = 7
        P8_Celsius = 7
        Fahrenheit = 8
        P8_Fahrenheit = 8
    End Enum

    ''' <summary>
    ''' How the by-time charts draw the single readings: Scatter (Time_Day) as loose points,
    ''' RealTimeTrend (AM) joined by a line in time-of-day order.
    ''' </summary>
    Public Enum MPTimeTrendEnum
        Scatter = 0
        Time_Day = 0
        RealTimeTrend = 1
        AM = 1
    End Enum

    ''' <summary>
    ''' Marker of a series, numbered as PublicFunction.getMSChart_MarkStyle passes them.
    ''' </summary>
    Public Enum MSchart_MarkerStyle
        None = 0
        Square = 1
        Diamond = 3
        Triangle = 4
        Star5 = 7
    End Enum

    ''' <summary>
    ''' The line and average colours of the first three meal slots (Gen, AC, PC).
    ''' </summary>
    Public NotInheritable Class default_COLOR
        Public Shared ReadOnly COLOR_Line1 As Color = Color.FromArgb(31, 119, 180)
        Public Shared ReadOnly COLOR_Avg1 As Color = Color.FromArgb(120, 175, 225)
        Public Shared ReadOnly COLOR_Line2 As Color = Color.FromArgb(214, 39, 40)
        Public Shared ReadOnly COLOR_Avg2 As Color = Color.FromArgb(240, 140, 140)
        Public Shared ReadOnly COLOR_Line3 As Color = Color.FromArgb(120, 80, 170)
        Public Shared ReadOnly COLOR_Avg3 As Color = Color.FromArgb(190, 165, 220)
    End Class

    ''' <summary>
    ''' The colours every chart shares. MainForm creates one and hands it to each chart.
    ''' </summary>
    Public Class Chart_Color
        Public Color_Background As Color = Color.White
        Public Color_Grid As Color = Color.Gainsboro
        ''' <summary>Target band of a single-parameter chart.</summary>
        Public Color_Target As Color = Color.FromArgb(60, 0, 170, 0)
        Public Color_Sys As Color = Color.FromArgb(214, 39, 40)
        Public Color_Dia As Color = Color.FromArgb(31, 119, 180)
        Public Color_HR As Color = Color.FromArgb(44, 160, 44)
        Public Color_SysAvg As Color = Color.FromArgb(240, 140, 140)
        Public Color_DiaAvg As Color = Color.FromArgb(120, 175, 225)
        Public Color_HRAvg As Color = Color.FromArgb(150, 210, 150)
        Public Color_SysTarget As Color = Color.FromArgb(40, 214, 39, 40)
        Public Color_DiaTarget As Color = Color.FromArgb(40, 31, 119, 180)
        Public Color_HRTarget As Color = Color.FromArgb(40, 44, 160, 44)
        ''' <summary>Text of the Hi/Lo labels.</summary>
        Public Color_HiLo As Color = Color.DarkOrange
    End Class

    ''' <summary>
    ''' One series of a chart: the readings of one meal slot, with its name (the legend text),
    ''' colours and marker.
    ''' </summary>
    Public MustInherit Class Series_infomation
        Public ReadOnly Name As String
        Public Color_Line As Color = default_COLOR.COLOR_Line1
        Public Color_Avg As Color = default_COLOR.COLOR_Avg1
        Public PSlot As Short
        Public MarkStyle As MSchart_MarkerStyle = MSchart_MarkerStyle.None

        Protected Sub New(ByVal sName As String)
            Name = sName
        End Sub
    End Class

    Public Class Series_infomation_Linear
        Inherits Series_infomation
        Public Sub New(ByVal sName As String)
            MyBase.New(sName)
        End Sub
    End Class

    Public Class Series_infomation_Time
        Inherits Series_infomation
        Public Sub New(ByVal sName As String)
            MyBase.New(sName)
        End Sub
    End Class

    Public Class Series_infomation_Week
        Inherits Series_infomation
        Public Sub New(ByVal sName As String)
            MyBase.New(sName)
        End Sub
    End Class

End Namespace

Namespace Global.Teldalor.StructLibrary

    ''' <summary>
    ''' One reading of a single-parameter meter (glucose family or thermometer), as
    ''' Record2CarolChart fills it. mDate and mTime are already in MainForm.sDateFormat and
    ''' sTimeFormat. iSStatus is the secondary reading's status: 1 Lo, 2 Hi.
    ''' </summary>
    Public Class MPDataStruct
        Public mDate As String
        Public mTime As String
        Public PSlot As Short
        Public PValue As Single
        Public SValue As Single
        Public iSStatus As Integer
        Public sShowPName As String
        Public sShowPUnit As String
        Public sShowSName As String
        Public sShowSUnit As String
        Public hasValue As Boolean
    End Class

    ''' <summary>
    ''' One blood-pressure reading, as Record2CarolChart fills it.
    ''' </summary>
    Public Class BPDataStruct
        Public mDate As String
        Public mTime As String
        Public SysValue As Single
        Public DiaValue As Single
        Public HRValue As Single
        Public hasValue As Boolean
    End Class

End Namespace
