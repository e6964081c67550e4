' TEMPORARY placeholder (issue 6 replaces it)
Namespace Global.PCLinkMSChart
    Public Class Chart_Color
    End Class
    Public Class Series_infomation_Week
    End Class
    Public Class Series_infomation_Time
    End Class
    Public Class Series_infomation_Linear
    End Class
    Public Enum MSchart_MarkerStyle
        None = 0
    End Enum
End Namespace
Namespace Global.Teldalor.StructLibrary
    Public Class MPDataStruct
    End Class
    Public Class BPDataStruct
    End Class
End Namespace
