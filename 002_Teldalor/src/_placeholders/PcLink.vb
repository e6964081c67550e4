' TEMPORARY placeholder (issue 4 replaces it with the C# library)
Namespace Global.TeldaLor.PcLink.Meter
    Public Class AbstractMeter
    End Class
End Namespace
Namespace Global.TeldaLor.PcLink.Connection
    Public Class AbstractConnection
    End Class
    Public Class SiliconLabHIDConnection
    End Class
    Public Class RS232Connection
    End Class
    Public Class RS232Connection_forBT
    End Class
    Public Enum BaudRateType
        BaudRate_Unknown = 0
    End Enum
End Namespace
