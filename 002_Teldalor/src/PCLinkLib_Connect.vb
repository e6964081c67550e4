''' <summary>
''' Connects the PC to a measuring meter over a USB HID cable or a COM port (cable or Bluetooth),
''' then clears records, sets the clock, downloads readings into a DataTable and reads or writes
''' target ranges. Connect2Meter must run first: it fixes bIsCable, MeterID and the working port.
''' Each later operation reconnects through ConnectMeter with those values, works on myMeter and
''' ends with disConnect. On COM ports, connectRS232 first probes a port for a baud rate, which is
''' cached in a Shared field across instances; ConnectByRS232 then reopens the port with a
''' model-specific meter class. Most meter classes must report a project number matching MeterID.
''' </summary>
Public Class PCLinkLib_Connect
    ''' <summary>00=cable, 01=V2_3</summary>
    Private Enum Connectby
        ''' <summary>For 3205,4243 SiliconLabHID usb, "162" usb(1400v1,1400v4,1400v3,093),4227,4209,190(V1),523,468,527B</summary>
        cable = 0
        ''' <summary>3215,4255,4253,4238,4231(V2,V3),920(V3),ST(HC),(BT can't read meter's time)</summary>
        V2_3 = 1
    End Enum
    ''' <summary>
    ''' Four-character model code taken from the caller's id. It selects the Select case on both
    ''' connect paths, and for most meter classes it must equal the code in the meter's reported
    ''' project number.
    ''' </summary>
    Private MeterID As String
    ''' <summary>
    ''' Port or address kept from Connect2Meter, which every later operation passes back to
    ''' ConnectMeter. After a COM connection it holds the port number as text, e.g. "5".
    ''' </summary>
    Private sMeterMAC_ComPort As String
    ''' <summary>
    ''' Shared, like the two RS232 fields and connectBaudRateType, so all instances use the same
    ''' links. disConnect closes myConn but does not clear it.
    ''' </summary>
    Private Shared myConn As TeldaLor.PcLink.Connection.SiliconLabHIDConnection
    ''' <summary>
    ''' Cable-mode serial link. connectRS232 closes and clears it after each probe, and
    ''' ConnectByRS232 then sets it again on the chosen port.
    ''' </summary>
    Private Shared myRSConn As TeldaLor.PcLink.Connection.RS232Connection
    ''' <summary>
    ''' Bluetooth counterpart of myRSConn, used whenever bIsCable is V2_3; it is closed and cleared
    ''' the same way.
    ''' </summary>
    Private Shared myRSConn_BT As TeldaLor.PcLink.Connection.RS232Connection_forBT
    ''' <summary>
    ''' Meter object that every read and write goes through. disConnect closes it but leaves the
    ''' reference set, so it still points at the last meter built.
    ''' </summary>
    Private myMeter As TeldaLor.PcLink.Meter.AbstractMeter
    ''' <summary>
    ''' Vendor and product ids passed to every SiliconLabHIDConnection made here.
    ''' </summary>
    Private Const MeterVID As UShort = &H10C4
    Private Const MeterPID As UShort = &HEA80
    ''' <summary>
    ''' Ids used only for the ST_HIDConnection of model 4261, on both the HID and the COM path.
    ''' </summary>
    Private Const MeterVID_ST As UShort = &H255A
    Private Const MeterPID_ST As UShort = &H4FFF

    ''' <summary>
    ''' Baud rate that last answered a probe; Unknown means no rate is cached. Because the field is
    ''' Shared, a rate found for one meter is tried first on the next connection in any instance.
    ''' </summary>
    Private Shared connectBaudRateType As TeldaLor.PcLink.Connection.BaudRateType
    ''' <summary>
    ''' Holds a Connectby value, not a Boolean. Connect2Meter (and ConnectMeter) set it, and every
    ''' later branch reads it to choose cable or Bluetooth connection objects.
    ''' </summary>
    Private bIsCable As Connectby '0 cable,1 v2_3
    ''' <summary>
    ''' Retry argument handed to meter constructors on the COM path; the HID path passes literal
    ''' values instead.
    ''' </summary>
    Private iretry As Integer = 3 '連接重試
    ''' <summary>
    ''' Milliseconds slept around each Bluetooth connection creation, both in probing and in the
    ''' generic Bluetooth connect.
    ''' </summary>
    Private iV2_V3_delay As Integer = 500
    ''' <summary>
    ''' Entry point that must run before every other operation. IsCable True picks the cable path
    ''' (HID, then COM ports); False picks the V2_3 path (COM ports only). The HID path never writes
    ''' Successful_Port, so after an HID success the caller's value is what gets remembered.
    ''' </summary>
    Friend Function Connect2Meter(ByVal sMAC As String, ByVal Meter_ID As String, ByVal IsCable As Boolean, ByRef Successful_Port As String) As Boolean
        bIsCable = Connectby.V2_3
        If IsCable Then
            bIsCable = Connectby.cable
        End If
        Dim bConnect As Boolean = ConnectMeter(sMAC, Meter_ID, Successful_Port)
        If bConnect Then
            ' Replaces the MAC that the V2_3 branch stored with the port that worked, e.g. "5"
            ' after a scan found COM5. ConnectMeter later parses this text as an explicit port, so
            ' reconnecting skips the scan.
            sMeterMAC_ComPort = Successful_Port
        End If
        Return bConnect
    End Function
    ''' <summary>
    ''' Chooses the link kind from bIsCable and returns whether myMeter is connected. Connect2Meter
    ''' calls it first, and each operation calls it again with the remembered sMeterMAC_ComPort.
    ''' Wherever a port is used, sMAC goes through Integer.Parse, so non-digit text that reaches it
    ''' throws out of this method uncaught.
    ''' </summary>
    Private Function ConnectMeter(ByVal sMAC As String, ByVal Meter_ID As String, ByRef Successful_Port As String) As Boolean
        If bIsCable = Connectby.cable Then '0 cable,1 v2_3
            ' The model code is the four characters after the first two, e.g. "xx4243" gives
            ' "4243". An id shorter than six characters leaves MeterID at its previous value.
            If Meter_ID.Length >= 6 Then
                MeterID = Meter_ID.Substring(2, 4)
            End If
            ' On the cable path HID is tried first, and COM ports are tried only when HID fails.
            If ConnectByHID() = True Then
                Return True
            End If
            ' An empty value or one of 12 or more characters means no port is known, so "0" makes
            ' ConnectByRS232 scan the ports. A short number such as "7" connects to COM7 only.
            If sMAC = String.Empty OrElse sMAC.Length >= 12 Then
                sMAC = "0"
            End If
            ' Reached only after HID failed. A value that is not a number throws from
            ' Integer.Parse.
            Return ConnectByRS232(Integer.Parse(sMAC), Successful_Port)
        Else
            ' Stored before the attempt; Connect2Meter replaces it with the port that worked only
            ' on success.
            sMeterMAC_ComPort = sMAC
            ' Only the literal "000000000000" or text of another length gets through, and it is
            ' used as a port number: "000000000000" parses to 0 and scans the Bluetooth ports,
            ' while "5" opens COM5. Any other 12-character address returns False without trying.
            If sMAC = "000000000000" OrElse sMAC.Length <> "000000000000".Length Then
                If Meter_ID.Length >= 6 Then
                    MeterID = Meter_ID.Substring(2, 4)
                End If
                bIsCable = Connectby.V2_3
                Return ConnectByRS232(Integer.Parse(sMAC), Successful_Port)
            End If
            Return False
        End If
    End Function
    ''' <summary>
    ''' Opens the USB HID link with MeterVID/MeterPID and builds the meter class chosen by MeterID,
    ''' with fallback baud rates or classes for some models. Any exception inside closes every link
    ''' and returns False. The final check accepts Td3018_527, Td4222 and Td4243 objects as built;
    ''' any other meter must report a project number matching MeterID.
    ''' </summary>
    Private Function ConnectByHID() As Boolean
        Dim bConnectSuccess As Boolean = False
        Try
            Select MeterID
                ' Td4243 objects skip the project-number check below, so Connect's return value
                ' alone decides success.
                Case "4243"
                    myConn = New TeldaLor.PcLink.Connection.SiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                    myMeter = New TeldaLor.PcLink.Meter.Td4243(myConn, 7, 50, 500, 3)
                    bConnectSuccess = myMeter.Connect
                ' Three attempts in order: library auto-detection at 9600 with a probe command,
                ' auto-detection at 19200, then a plain Td4243 at 9600. Each failed step
                ' disconnects before the next step replaces myConn.
                Case "4231"
                    Dim bBGM3 As Boolean = False
                    myConn = TeldaLor.PcLink.Connection.ConnectionManager.CreateSiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                    Try
                        ' GetConnectedMeter signals failure by throwing, so simply returning is
                        ' what sets bBGM3.
                        myMeter = TeldaLor.PcLink.Meter.MeterManager.GetConnectedMeter(myConn)
                        bBGM3 = True
                    Catch
                        bConnectSuccess = False
                        myConn.DisconnectMeter()
                    End Try
                    If bBGM3 Then
                        Try
                            ' Fixed command sent straight over the connection, with an 8-byte
                            ' reply expected. An exception here means the auto-detected meter did
                            ' not answer it.
                            Dim cmd_check As Byte() = New Byte() {&H51, &H24, 0, 0, 0, 0, &HA3}
                            myConn.SendAndReceive(cmd_check, 8)
                            bConnectSuccess = True
                        Catch
                            bConnectSuccess = False
                            myConn.DisconnectMeter()
                        End Try
                    End If
                    ' The 19200 attempt runs only when auto-detection at 9600 threw. If detection
                    ' returned but the probe failed, control goes straight to the Td4243 fallback.
                    If bConnectSuccess = True OrElse bBGM3 = True Then
                    Else
                        myConn = TeldaLor.PcLink.Connection.ConnectionManager.CreateSiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                        Try
                            myMeter = TeldaLor.PcLink.Meter.MeterManager.GetConnectedMeter(myConn)
                            bConnectSuccess = True
                        Catch
                            bConnectSuccess = False
                            myConn.DisconnectMeter()
                        End Try
                    End If
                    ' Last resort for 4231: the same setup as case 4243, which also bypasses the
                    ' project-number check.
                    If bConnectSuccess = True Then
                    Else
                        myConn = New TeldaLor.PcLink.Connection.SiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                        Try
                            myMeter = New TeldaLor.PcLink.Meter.Td4243(myConn, 7, 50, 500, 3)
                            bConnectSuccess = myMeter.Connect
                        Catch
                            bConnectSuccess = False
                            myConn.DisconnectMeter()
                        End Try
                    End If
                Case "4223"
                    myConn = New TeldaLor.PcLink.Connection.SiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                    myMeter = New TeldaLor.PcLink.Meter.Td4243(myConn, 7, 50, 500, 3)
                    bConnectSuccess = myMeter.Connect
                ' GenBgmMeter at 19200 comes first. If it throws, its Disconnect is called and the
                ' Td4222 fallback at 9600 follows.
                Case "4225"
                    myConn = New TeldaLor.PcLink.Connection.SiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                    Try
                        myMeter = New TeldaLor.PcLink.Meter.GenBgmMeter(myConn)
                        bConnectSuccess = myMeter.Connect
                    Catch
                        myMeter.Disconnect()
                        bConnectSuccess = False
                    End Try
                    If bConnectSuccess = True Then
                    Else
                        myConn = New TeldaLor.PcLink.Connection.SiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                        myMeter = New TeldaLor.PcLink.Meter.Td4222(myConn, 1, 50, 1000, 1)
                        Try
                            bConnectSuccess = myMeter.Connect
                            ' Success here means only that Connect did not throw, because its
                            ' return value is overwritten with True.
                            bConnectSuccess = True
                        Catch
                            bConnectSuccess = False
                            myConn.DisconnectMeter()
                        End Try
                    End If
                ' Td4227 is not one of the three exempt classes, so after connecting it must also
                ' report a project number whose code is "4227".
                Case "4227" ' cable
                    myConn = New TeldaLor.PcLink.Connection.SiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                    myMeter = New TeldaLor.PcLink.Meter.Td4227(myConn, 7, 50, 500, 3)
                    bConnectSuccess = myMeter.Connect
                Case "4222" ' cable
                    ' No fallback for 4222: GenBgmMeter at 19200 only, followed by the
                    ' project-number check.
                    myConn = TeldaLor.PcLink.Connection.ConnectionManager.CreateSiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                    myMeter = New TeldaLor.PcLink.Meter.GenBgmMeter(myConn, 1, 50, 500, 3)
                    bConnectSuccess = myMeter.Connect
                ' Both codes share Td4222 at 9600, which is exempt from the project-number check,
                ' so a 4207 and a 4209 are not told apart here.
                Case "4209", "4207"
                    myConn = New TeldaLor.PcLink.Connection.SiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                    myMeter = New TeldaLor.PcLink.Meter.Td4222(myConn, 1, 50, 1000, 1)
                    bConnectSuccess = myMeter.Connect
                ' One GenBgmMeter setup at 19200 serves all three codes; the project-number check
                ' below tells them apart.
                Case "4238", "4253", "4255"
                    myConn = New TeldaLor.PcLink.Connection.SiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                    myMeter = New TeldaLor.PcLink.Meter.GenBgmMeter(myConn, 1, 50, 500, 2)
                    bConnectSuccess = myMeter.Connect
                Case "4261"
                    ' Uses its own HID ids and a local connection that is not kept in myConn, so
                    ' disConnect reaches it only through myMeter.Disconnect.
                    Dim myST As New TeldaLor.PcLink.Connection.ST_HIDConnection(MeterVID_ST, MeterPID_ST)
                    myMeter = New TeldaLor.PcLink.Meter.GenBgmMeter(myST, 1, 50, 500, 3)
                    bConnectSuccess = myMeter.Connect
                ' Td3213 is tried at 19200, then at 9600. Both codes are then checked against the
                ' meter's project number.
                Case "3213", "3215"
                    myConn = New TeldaLor.PcLink.Connection.SiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                    Try
                        myMeter = New TeldaLor.PcLink.Meter.Record.Td3213(myConn, 7, 50, 500, 3)
                        bConnectSuccess = myMeter.Connect
                    Catch
                        bConnectSuccess = False
                        myConn.DisconnectMeter()
                    End Try
                    If bConnectSuccess = True Then
                    Else
                        myConn = New TeldaLor.PcLink.Connection.SiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                        Try
                            myMeter = New TeldaLor.PcLink.Meter.Record.Td3213(myConn, 7, 50, 500, 3) ' do not use spi, not save at AP sn
                            bConnectSuccess = myMeter.Connect
                        Catch
                            bConnectSuccess = False
                            myConn.DisconnectMeter()
                        End Try
                    End If
                ' 3128 has no fallback: GenBpmMeter at 19200 only.
                Case "3128"
                    myConn = New TeldaLor.PcLink.Connection.SiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                    myMeter = New TeldaLor.PcLink.Meter.GenBpmMeter(myConn)
                    bConnectSuccess = myMeter.Connect
                ' GenBpmMeter at 19200 first; if that fails, Td3018_527 at 9600.
                Case "3022", "3018", "3026"
                    myConn = TeldaLor.PcLink.Connection.ConnectionManager.CreateSiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                    Try
                        myMeter = New TeldaLor.PcLink.Meter.GenBpmMeter(myConn)
                        bConnectSuccess = myMeter.Connect
                    Catch
                        myMeter.Disconnect()
                        bConnectSuccess = False
                    End Try
                    If bConnectSuccess = True Then
                    Else
                        myConn = New TeldaLor.PcLink.Connection.SiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                        myMeter = New TeldaLor.PcLink.Meter.Td3018_527(myConn, 10, 50, 500, 1)
                        Try
                            bConnectSuccess = myMeter.Connect
                            ' Reading memory data at 0, 0 acts as a probe. If it throws, the
                            ' fallback fails; otherwise success is forced True whatever Connect
                            ' returned.
                            myMeter.GetMemoryData(0, 0)
                            bConnectSuccess = True
                        Catch
                            bConnectSuccess = False
                            myConn.DisconnectMeter()
                        End Try
                    End If
                ' Unknown codes rely on library auto-detection at 19200. Success here only means a
                ' connection object was created; the check below then requires the project number
                ' to match MeterID.
                Case Else
                    myConn = TeldaLor.PcLink.Connection.ConnectionManager.CreateSiliconLabHIDConnection(MeterVID, MeterPID, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                    If myConn IsNot Nothing Then
                        myMeter = TeldaLor.PcLink.Meter.MeterManager.GetConnectedMeter(myConn)
                        bConnectSuccess = True
                    End If
            End Select
            ' These three classes skip verification. For any other class, a mismatched project
            ' number disconnects and fails the attempt.
            If TypeOf myMeter Is TeldaLor.PcLink.Meter.Td3018_527 Then
            Else
                If TypeOf myMeter Is TeldaLor.PcLink.Meter.Td4222 Then
                Else
                    If TypeOf myMeter Is TeldaLor.PcLink.Meter.Td4243 Then
                    Else
                        If bConnectSuccess Then
                            Dim meterinfo As TeldaLor.PcLink.Meter.Record.MeterInfo = myMeter.GetMeterInfo
                            Dim sn As String
                            ' The code is cut from the project number the same way MeterID was:
                            ' "xx4238" gives "4238", and a 4- or 5-character value gives its first
                            ' four. Fewer than four characters makes Substring throw into the
                            ' Catch, which fails the attempt.
                            If meterinfo.ProjectNo.Length >= 6 Then
                                sn = meterinfo.ProjectNo.Substring(2, 4)
                            Else
                                sn = meterinfo.ProjectNo.Substring(0, 4)
                            End If
                            ' Compared case-insensitively, so "abcd" matches "ABCD".
                            If sn.ToLower = MeterID.ToLower Then
                                bConnectSuccess = True
                            Else
                                bConnectSuccess = False
                                disConnect()
                            End If
                        End If
                    End If
                End If
            End If
        Catch
            ' Any exception, including a failed constructor or cast, ends as a failed attempt with
            ' every link closed.
            bConnectSuccess = False
            disConnect()
        End Try
        Return bConnectSuccess
    End Function
    ''' <summary>
    ''' Works in two phases: connectRS232 probes a port for a baud rate and then closes it, and the
    ''' Select below reopens that port with the model-specific meter class. A ComPort of 0 or less
    ''' scans the port list for the current link kind, lowest number first; a positive value tries
    ''' only that port. Successful_Port receives the port number as text.
    ''' </summary>
    Private Function ConnectByRS232(ByVal ComPort As Integer, ByRef Successful_Port As String) As Boolean
        Dim bConnectSuccess As Boolean = False
        Dim iPort As Integer = 0
        ' Used as is for an explicit port. The scan overwrites it with each port tried, so
        ' afterwards it names the winning port, or the last one tried.
        Dim portName As String = "COM" & ComPort

        If ComPort <= 0 Then ' auto
            Dim Port_List As New List(Of String)
            If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                ' Cable mode lists ports from getTeldalor_COM_Port_List, and V2_3 mode lists those
                ' from getBluetooth_COM_Port_List.
                Port_List = PublicFunction.getTeldalor_COM_Port_List()
            Else
                Port_List = PublicFunction.getBluetooth_COM_Port_List()
            End If
            Dim Port_Int_List As New List(Of Short) ' old:Integer, gap smaller > 32767
            Port_Int_List.Clear()
            For Each s In Port_List
                ' Keeps only the digits of each name, so "COM12" gives 12. A name with no digits
                ' fails TryParse, which sets iPort to 0, and is skipped. The Short list holds port
                ' numbers up to 32767.
                Int32.TryParse(System.Text.RegularExpressions.Regex.Replace(s, "[^0-9]", ""), iPort)
                If iPort > 0 Then Port_Int_List.Add(iPort)
            Next
            ' Numeric ascending order, so COM3 is tried before COM10 even though "COM10" sorts
            ' first as text.
            Port_Int_List.Sort()

            If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                ' The first port whose probe succeeds wins and ends the scan.
                For i As Integer = 0 To Port_Int_List.Count - 1
                    portName = "COM" & Port_Int_List(i)
                    If connectRS232(portName, MeterID, Connectby.cable) Then
                        Successful_Port = Port_Int_List(i).ToString
                        bConnectSuccess = True
                        Exit For
                    End If
                Next
            Else
                For i As Integer = 0 To Port_Int_List.Count - 1
                    portName = "COM" & Port_Int_List(i)
                    If connectRS232(portName, MeterID, Connectby.V2_3) Then
                        Successful_Port = Port_Int_List(i).ToString
                        bConnectSuccess = True
                        Exit For
                    End If
                Next
            End If
        Else ' input comport
            ' Set before the attempt, so it names the port even when connecting fails.
            Successful_Port = ComPort.ToString
            bConnectSuccess = connectRS232(portName, MeterID, bIsCable)
        End If

        ' Runs only after a successful probe. connectBaudRateType now holds the rate that
        ' answered; the 4243 case and Case Else reuse it, while the other cases fix their own
        ' rate.
        If bConnectSuccess Then
            Try
                Select MeterID
                    Case "4243"
                        ' Cable mode uses RS232Connection and V2_3 mode uses
                        ' RS232Connection_forBT. Every case below branches the same way and keeps
                        ' the connection in the matching Shared field.
                        If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                            myRSConn = New TeldaLor.PcLink.Connection.RS232Connection(portName, connectBaudRateType)
                            myMeter = New TeldaLor.PcLink.Meter.Td4243(myRSConn, 7, 50, 500, iretry)
                        Else
                            myRSConn_BT = New TeldaLor.PcLink.Connection.RS232Connection_forBT(portName, connectBaudRateType)
                            myMeter = New TeldaLor.PcLink.Meter.Td4243(myRSConn_BT, 7, 50, 500, iretry)
                        End If

                        bConnectSuccess = myMeter.Connect
                    ' Same three-step sequence as the HID case 4231, on the COM port:
                    ' auto-detection at 9600 with a probe command, auto-detection at 19200, then
                    ' Td4243 at 9600.
                    Case "4231"
                        Dim bBGM3 As Boolean = False
                        Try
                            If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                myRSConn = TeldaLor.PcLink.Connection.ConnectionManager.CreateRS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                                myMeter = TeldaLor.PcLink.Meter.MeterManager.GetConnectedMeter(myRSConn)
                            Else
                                myRSConn_BT = TeldaLor.PcLink.Connection.ConnectionManager.CreateBTRS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                                myMeter = TeldaLor.PcLink.Meter.MeterManager.GetConnectedMeter(myRSConn_BT)
                            End If

                            bBGM3 = True
                        Catch
                            bConnectSuccess = False
                            ' Disconnects whichever Shared connection this link kind filled.
                            If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                myRSConn.DisconnectMeter()
                            Else
                                myRSConn_BT.DisconnectMeter()
                            End If
                        End Try
                        If bBGM3 Then
                            Try
                                Dim cmd_check As Byte() = New Byte() {&H51, &H24, 0, 0, 0, 0, &HA3}
                                If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                    myRSConn.SendAndReceive(cmd_check, 8)
                                Else
                                    myRSConn_BT.SendAndReceive(cmd_check, 8)
                                End If
                                bConnectSuccess = True
                            Catch
                                bConnectSuccess = False
                                If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                    myRSConn.DisconnectMeter()
                                Else
                                    myRSConn_BT.DisconnectMeter()
                                End If
                            End Try
                        End If

                        ' As on the HID path, the 19200 attempt runs only if auto-detection at
                        ' 9600 threw.
                        If bConnectSuccess = True OrElse bBGM3 = True Then
                        Else
                            Try
                                If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                    myRSConn = TeldaLor.PcLink.Connection.ConnectionManager.CreateRS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                                    myMeter = TeldaLor.PcLink.Meter.MeterManager.GetConnectedMeter(myRSConn)
                                Else
                                    myRSConn_BT = TeldaLor.PcLink.Connection.ConnectionManager.CreateBTRS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                                    myMeter = TeldaLor.PcLink.Meter.MeterManager.GetConnectedMeter(myRSConn_BT)
                                End If
                                bConnectSuccess = True
                            Catch
                                bConnectSuccess = False
                                If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                    myRSConn.DisconnectMeter()
                                Else
                                    myRSConn_BT.DisconnectMeter()
                                End If
                            End Try
                        End If
                        If bConnectSuccess = True Then
                        Else ' generic connect
                            Try
                                If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                    myRSConn = New TeldaLor.PcLink.Connection.RS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                                    myMeter = New TeldaLor.PcLink.Meter.Td4243(myRSConn, 7, 50, 500, iretry)
                                Else
                                    myRSConn_BT = New TeldaLor.PcLink.Connection.RS232Connection_forBT(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                                    myMeter = New TeldaLor.PcLink.Meter.Td4243(myRSConn_BT, 7, 50, 500, iretry)
                                End If

                                bConnectSuccess = myMeter.Connect
                            Catch
                                bConnectSuccess = False
                                If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                    myRSConn.DisconnectMeter()
                                Else
                                    myRSConn_BT.DisconnectMeter()
                                End If
                            End Try
                        End If
                    Case "4223"
                        If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                            myRSConn = New TeldaLor.PcLink.Connection.RS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                            myMeter = New TeldaLor.PcLink.Meter.Td4243(myRSConn, 7, 50, 500, iretry)
                        Else
                            myRSConn_BT = New TeldaLor.PcLink.Connection.RS232Connection_forBT(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                            myMeter = New TeldaLor.PcLink.Meter.Td4243(myRSConn_BT, 7, 50, 500, iretry)
                        End If

                        bConnectSuccess = myMeter.Connect
                    ' GenBgmMeter at 19200, then Td4222 at 9600. In the fallback, success again
                    ' means only that Connect did not throw.
                    Case "4225"
                        Try
                            If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                myRSConn = New TeldaLor.PcLink.Connection.RS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                                myMeter = New TeldaLor.PcLink.Meter.GenBgmMeter(myRSConn)
                            Else
                                myRSConn_BT = New TeldaLor.PcLink.Connection.RS232Connection_forBT(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                                myMeter = New TeldaLor.PcLink.Meter.GenBgmMeter(myRSConn_BT)
                            End If

                            bConnectSuccess = myMeter.Connect
                        Catch
                            myMeter.Disconnect()
                            bConnectSuccess = False
                        End Try
                        If bConnectSuccess = True Then
                        Else ' generic connect
                            If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                myRSConn = New TeldaLor.PcLink.Connection.RS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                                myMeter = New TeldaLor.PcLink.Meter.Td4222(myRSConn, 1, 50, 1000, iretry)
                            Else
                                myRSConn_BT = New TeldaLor.PcLink.Connection.RS232Connection_forBT(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                                myMeter = New TeldaLor.PcLink.Meter.Td4222(myRSConn_BT, 1, 50, 1000, iretry)
                            End If
                            Try
                                bConnectSuccess = myMeter.Connect
                                bConnectSuccess = True
                            Catch
                                bConnectSuccess = False
                                If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                    myRSConn.DisconnectMeter()
                                Else
                                    myRSConn_BT.DisconnectMeter()
                                End If
                            End Try
                        End If

                    ' No fallback here; Td4227 must then pass the project-number check.
                    Case "4227" 'cable
                        If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                            myRSConn = New TeldaLor.PcLink.Connection.RS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                            myMeter = New TeldaLor.PcLink.Meter.Td4227(myRSConn, 7, 50, 500, iretry)
                        Else
                            myRSConn_BT = New TeldaLor.PcLink.Connection.RS232Connection_forBT(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                            myMeter = New TeldaLor.PcLink.Meter.Td4227(myRSConn_BT, 7, 50, 500, iretry)
                        End If
                        bConnectSuccess = myMeter.Connect
                    ' On this path 4222 shares the Td4222 setup at 9600 with 4209 and 4207, so all
                    ' three skip verification.
                    Case "4222", "4209", "4207" 'cable
                        If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                            myRSConn = New TeldaLor.PcLink.Connection.RS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                            myMeter = New TeldaLor.PcLink.Meter.Td4222(myRSConn, 1, 50, 1000, iretry)
                        Else
                            myRSConn_BT = New TeldaLor.PcLink.Connection.RS232Connection_forBT(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                            myMeter = New TeldaLor.PcLink.Meter.Td4222(myRSConn_BT, 1, 50, 1000, iretry)
                        End If

                        bConnectSuccess = myMeter.Connect
                    Case "4238", "4253", "4255"
                        If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                            myRSConn = New TeldaLor.PcLink.Connection.RS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                            myMeter = New TeldaLor.PcLink.Meter.GenBgmMeter(myRSConn, 1, 50, 500, iretry)
                        Else
                            myRSConn_BT = New TeldaLor.PcLink.Connection.RS232Connection_forBT(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                            myMeter = New TeldaLor.PcLink.Meter.GenBgmMeter(myRSConn_BT, 1, 50, 500, iretry)
                        End If

                        bConnectSuccess = myMeter.Connect
                    Case "4261"
                        ' Ignores portName and opens the HID link with the ST ids, as the HID path
                        ' does. The COM probe above only decides whether this is tried.
                        Dim myST As New TeldaLor.PcLink.Connection.ST_HIDConnection(MeterVID_ST, MeterPID_ST)
                        myMeter = New TeldaLor.PcLink.Meter.GenBgmMeter(myST, 1, 50, 500, iretry)
                        bConnectSuccess = myMeter.Connect
                    Case "3213", "3215"
                        Try
                            If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                myRSConn = New TeldaLor.PcLink.Connection.RS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                                myMeter = New TeldaLor.PcLink.Meter.Record.Td3213(myRSConn, 7, 50, 500, iretry)
                            Else
                                myRSConn_BT = New TeldaLor.PcLink.Connection.RS232Connection_forBT(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                                myMeter = New TeldaLor.PcLink.Meter.Record.Td3213(myRSConn_BT, 7, 50, 500, iretry)
                            End If

                            bConnectSuccess = myMeter.Connect
                        Catch
                            bConnectSuccess = False
                            If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                myRSConn.DisconnectMeter()
                            Else
                                myRSConn_BT.DisconnectMeter()
                            End If
                        End Try
                        If bConnectSuccess = True Then
                        Else
                            Try
                                If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                    myRSConn = New TeldaLor.PcLink.Connection.RS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                                    myMeter = New TeldaLor.PcLink.Meter.Record.Td3213(myRSConn, 7, 50, 500, iretry) ' do not use spi, not save at AP sn
                                Else
                                    myRSConn_BT = New TeldaLor.PcLink.Connection.RS232Connection_forBT(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                                    myMeter = New TeldaLor.PcLink.Meter.Record.Td3213(myRSConn_BT, 7, 50, 500, iretry) ' do not use spi, not save at AP sn
                                End If

                                bConnectSuccess = myMeter.Connect
                            Catch
                                bConnectSuccess = False
                                If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                    myRSConn.DisconnectMeter()
                                Else
                                    myRSConn_BT.DisconnectMeter()
                                End If
                            End Try
                        End If
                    Case "3128"
                        If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                            myRSConn = New TeldaLor.PcLink.Connection.RS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                            myMeter = New TeldaLor.PcLink.Meter.GenBpmMeter(myRSConn)
                        Else
                            myRSConn_BT = New TeldaLor.PcLink.Connection.RS232Connection_forBT(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                            myMeter = New TeldaLor.PcLink.Meter.GenBpmMeter(myRSConn_BT)
                        End If
                        bConnectSuccess = myMeter.Connect
                    ' GenBpmMeter at 19200, then Td3018_527 at 9600 with GetMemoryData(0, 0) as a
                    ' probe. Here success is Connect's own return value, and a throwing probe
                    ' turns it False.
                    Case "3022", "3018", "3026"
                        Try
                            If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                myRSConn = TeldaLor.PcLink.Connection.ConnectionManager.CreateRS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                                myMeter = New TeldaLor.PcLink.Meter.GenBpmMeter(myRSConn)
                            Else
                                myRSConn_BT = TeldaLor.PcLink.Connection.ConnectionManager.CreateBTRS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200)
                                myMeter = New TeldaLor.PcLink.Meter.GenBpmMeter(myRSConn_BT)
                            End If

                            bConnectSuccess = myMeter.Connect
                        Catch
                            myMeter.Disconnect()
                            bConnectSuccess = False
                        End Try
                        If bConnectSuccess = True Then
                        Else
                            If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                myRSConn = New TeldaLor.PcLink.Connection.RS232Connection(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                                myMeter = New TeldaLor.PcLink.Meter.Td3018_527(myRSConn, 10, 50, 500, iretry)
                            Else
                                myRSConn_BT = New TeldaLor.PcLink.Connection.RS232Connection_forBT(portName, TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600)
                                myMeter = New TeldaLor.PcLink.Meter.Td3018_527(myRSConn_BT, 10, 50, 500, iretry)
                            End If
                            Try
                                bConnectSuccess = myMeter.Connect
                                myMeter.GetMemoryData(0, 0)
                            Catch
                                bConnectSuccess = False
                                If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                                    myRSConn.DisconnectMeter()
                                Else
                                    myRSConn_BT.DisconnectMeter()
                                End If
                            End Try
                        End If

                    ' Unknown codes use library auto-detection at the cached baud rate. Success
                    ' only means a connection object was made, which leaves the real check to the
                    ' project-number test below.
                    Case Else
                        If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                            myRSConn = TeldaLor.PcLink.Connection.ConnectionManager.CreateRS232Connection(portName, connectBaudRateType)
                            If myRSConn IsNot Nothing Then
                                myMeter = TeldaLor.PcLink.Meter.MeterManager.GetConnectedMeter(myRSConn)
                                bConnectSuccess = True
                            End If
                        Else
                            If bIsCable = Connectby.V2_3 Then
                                ' Waits iV2_V3_delay milliseconds both before and after creating
                                ' the Bluetooth connection.
                                System.Threading.Thread.Sleep(iV2_V3_delay)
                            End If
                            myRSConn_BT = TeldaLor.PcLink.Connection.ConnectionManager.CreateBTRS232Connection(portName, connectBaudRateType)
                            If bIsCable = Connectby.V2_3 Then
                                System.Threading.Thread.Sleep(iV2_V3_delay)
                            End If
                            If myRSConn_BT IsNot Nothing Then
                                myMeter = TeldaLor.PcLink.Meter.MeterManager.GetConnectedMeter(myRSConn_BT)
                                bConnectSuccess = True
                            End If
                        End If

                End Select
                ' Same verification as ConnectByHID: any class other than the three listed must
                ' report a project number whose four-character code matches MeterID.
                If TypeOf myMeter Is TeldaLor.PcLink.Meter.Td3018_527 Then
                Else
                    If TypeOf myMeter Is TeldaLor.PcLink.Meter.Td4222 Then
                    Else
                        If TypeOf myMeter Is TeldaLor.PcLink.Meter.Td4243 Then
                        Else
                            If bConnectSuccess Then
                                Dim meterinfo As TeldaLor.PcLink.Meter.Record.MeterInfo = myMeter.GetMeterInfo
                                Dim sn As String
                                If meterinfo.ProjectNo.Length >= 6 Then
                                    sn = meterinfo.ProjectNo.Substring(2, 4)
                                Else
                                    sn = meterinfo.ProjectNo.Substring(0, 4)
                                End If
                                If sn.ToLower = MeterID.ToLower Then
                                    bConnectSuccess = True
                                Else
                                    bConnectSuccess = False
                                    disConnect()
                                End If
                            End If
                        End If
                    End If
                End If

            Catch
                ' Any exception during setup or verification fails the attempt. The port found by
                ' the probe is still reported in Successful_Port.
                bConnectSuccess = False
            End Try
        End If

        Return bConnectSuccess
    End Function

    ''' <summary>
    ''' Probes one port and reports whether any meter answers ConnectMeter, closing the link before
    ''' it returns; it builds no meter object. With no cached rate it tries 19200, then 9600, and
    ''' caches the first that answers. With a cached rate it tries only that rate; on failure it
    ''' clears the cache and calls itself once, which then searches both rates. The bIsCable
    ''' parameter shadows the field of the same name.
    ''' </summary>
    Private Function connectRS232(ByVal portName As String, ByVal sMeterID As String, ByVal bIsCable As Connectby) As Boolean
        Dim bConnect As Boolean = False
        ' Records whether a cached rate was in use at entry. It limits the retry at the end to one
        ' level, because the recursive call starts with the cache cleared.
        Dim bCached As Boolean = connectBaudRateType <> TeldaLor.PcLink.Connection.BaudRateType.BaudRate_Unknown
        Try
            If connectBaudRateType = TeldaLor.PcLink.Connection.BaudRateType.BaudRate_Unknown Then
                Dim bit_Type As TeldaLor.PcLink.Connection.BaudRateType = TeldaLor.PcLink.Connection.BaudRateType.BaudRate_Unknown
                Dim types As TeldaLor.PcLink.Connection.BaudRateType() = DirectCast([Enum].GetValues(GetType(TeldaLor.PcLink.Connection.BaudRateType)), TeldaLor.PcLink.Connection.BaudRateType())
                Dim iFor As Integer = 0
                Dim iEnd As Integer = 0
                sMeterID = sMeterID.ToUpper
                iFor = 0
                iEnd = 1
                Try
                    ' With iEnd = 1 only b = 0 and 1 run, so the 115200, 38400, 57600 and Unknown
                    ' branches are not reached unless the bounds change.
                    For b As Integer = iFor To iEnd
                        If b = 0 Then
                            bit_Type = TeldaLor.PcLink.Connection.BaudRateType.BaudRate_19200
                        ElseIf b = 1 Then
                            bit_Type = TeldaLor.PcLink.Connection.BaudRateType.BaudRate_9600
                        ElseIf b = 2 Then
                            bit_Type = TeldaLor.PcLink.Connection.BaudRateType.BaudRate_115200
                        ElseIf b = 3 Then
                            bit_Type = TeldaLor.PcLink.Connection.BaudRateType.BaudRate_38400
                        ElseIf b = 4 Then
                            bit_Type = TeldaLor.PcLink.Connection.BaudRateType.BaudRate_57600
                        ElseIf b = 5 Then
                            bit_Type = TeldaLor.PcLink.Connection.BaudRateType.BaudRate_Unknown
                        End If

                        If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                            myRSConn = TeldaLor.PcLink.Connection.ConnectionManager.CreateRS232Connection(portName, bit_Type)
                            ' A Nothing connection means the port could not be opened at this
                            ' rate, so the loop moves on to the next rate.
                            If myRSConn Is Nothing Then
                                bConnect = False
                                Continue For
                            End If

                            bConnect = myRSConn.ConnectMeter
                            If bConnect Then
                                ' Caching in the Shared field makes every later probe, in any
                                ' instance, start with this rate.
                                connectBaudRateType = bit_Type
                                Exit For
                            End If
                        Else
                            If Not bIsCable = Connectby.V2_3 Then
                                Exit For
                            End If
                            myRSConn_BT = TeldaLor.PcLink.Connection.ConnectionManager.CreateBTRS232Connection(portName, bit_Type)

                            ' Each Bluetooth attempt waits iV2_V3_delay (500 ms) after creating
                            ' the connection, so a search of both rates costs at least one second.
                            System.Threading.Thread.Sleep(iV2_V3_delay)

                            If myRSConn_BT Is Nothing Then
                                bConnect = False
                            Else
                                bConnect = myRSConn_BT.ConnectMeter()
                                If bConnect Then
                                    connectBaudRateType = bit_Type
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                Catch
                    ' An exception stops the rate search. The probe link is closed and cleared,
                    ' and the cache stays Unknown because it is set only on success.
                    If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                        If myRSConn IsNot Nothing Then myRSConn.DisconnectMeter()
                        myRSConn = Nothing
                    Else
                        If myRSConn_BT IsNot Nothing Then myRSConn_BT.DisconnectMeter()
                        myRSConn_BT = Nothing
                    End If
                End Try
            Else
                If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                    myRSConn = TeldaLor.PcLink.Connection.ConnectionManager.CreateRS232Connection(portName, connectBaudRateType)
                    If myRSConn Is Nothing Then
                        bConnect = False
                    Else
                        bConnect = myRSConn.ConnectMeter
                        If Not bConnect Then
                            ' A failed attempt at the cached rate clears the cache, and 19200 and
                            ' 9600 are then searched again on this port (see the end).
                            connectBaudRateType = TeldaLor.PcLink.Connection.BaudRateType.BaudRate_Unknown
                        End If
                    End If
                Else
                    ' Bluetooth version of the cached-rate attempt, which clears the cache on
                    ' failure in the same way.
                    myRSConn_BT = TeldaLor.PcLink.Connection.ConnectionManager.CreateBTRS232Connection(portName, connectBaudRateType)
                    If bIsCable = Connectby.V2_3 Then
                        System.Threading.Thread.Sleep(iV2_V3_delay)
                    End If
                    If myRSConn_BT Is Nothing Then
                        bConnect = False
                    Else
                        bConnect = myRSConn_BT.ConnectMeter()
                        If Not bConnect Then
                            connectBaudRateType = TeldaLor.PcLink.Connection.BaudRateType.BaudRate_Unknown
                        End If
                    End If
                End If
            End If

        Catch
            bConnect = False
            If bIsCable = Connectby.cable Then '0 cable,1 v2_3
                If myRSConn IsNot Nothing Then myRSConn.DisconnectMeter()
                myRSConn = Nothing
            Else
                If myRSConn_BT IsNot Nothing Then myRSConn_BT.DisconnectMeter()
                myRSConn_BT = Nothing
            End If
        End Try
        ' Always closed, because the probe only finds the rate; ConnectByRS232 reopens the port
        ' afterwards.
        If bIsCable = Connectby.cable Then '0 cable,1 v2_3
            If myRSConn IsNot Nothing Then myRSConn.DisconnectMeter()
            myRSConn = Nothing
        Else
            If myRSConn_BT IsNot Nothing Then myRSConn_BT.DisconnectMeter()
            myRSConn_BT = Nothing
        End If
        ' Example: 19200 is cached but the meter now answers only at 9600. The first attempt fails
        ' and clears the cache, and bCached is True, so the recursive call searches 19200 then
        ' 9600 and caches 9600. Inside that call bCached is False, so it cannot recurse again.
        If Not bConnect AndAlso bCached AndAlso connectBaudRateType = TeldaLor.PcLink.Connection.BaudRateType.BaudRate_Unknown Then
            bConnect = connectRS232(portName, sMeterID, bIsCable)
        End If
        Return bConnect
    End Function

    ''' <summary>
    ''' Public way to close whatever link is open. Fields that are not set are skipped.
    ''' </summary>
    Public Sub DisConnect2Meter()
        disConnect()
    End Sub
    ''' <summary>
    ''' Closes the meter, then each connection field that is set. The RS232 fields are cleared
    ''' afterwards, but myConn and myMeter keep their references. The single Try swallows every
    ''' exception, so an error on one close skips the closes after it.
    ''' </summary>
    Private Sub disConnect()
        Try
            If myMeter IsNot Nothing Then
                myMeter.Disconnect()
            End If
            If myConn IsNot Nothing Then
                myConn.DisconnectMeter()
            End If
            If myRSConn IsNot Nothing Then
                myRSConn.DisconnectMeter()
                myRSConn = Nothing
            End If
            If myRSConn_BT IsNot Nothing Then
                myRSConn_BT.DisconnectMeter()
                myRSConn_BT = Nothing
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Erases the meter's records and always disconnects afterwards. With bMultiUser the user
    ''' number is stored as 1 in the settings and user 1 is cleared; otherwise user number 0 goes to
    ''' clearMemory.
    ''' </summary>
    Friend Function ClearRecord(ByVal bMultiUser As Boolean) As Boolean
        Dim bClear As Boolean = True
        If bMultiUser Then
            '>>[MeterBus]----------------
            My.Settings.Default.SUserNo = 1
            ' Saved before clearing, so the setting keeps 1 even if clearing then fails.
            My.Settings.Default.Save()
            bClear = clearMemory(Convert.ToByte(My.Settings.Default.SUserNo))
            disConnect()
            '<<[MeterBus]----------------
        Else
            bClear = clearMemory(0)
            disConnect()
        End If
        Return bClear
    End Function

    ''' <summary>
    ''' Reconnects with the remembered port and MeterID, then clears records through myMeter. A 3261
    ''' meter with sub-model "E" has both users cleared whatever UserNo says; every other meter gets
    ''' UserNo cast directly to MeterUserNo.
    ''' </summary>
    Private Function clearMemory(UserNo As Byte) As Boolean
        Try
            Dim bConnect As Boolean = False
            Dim sComPort As String = ""
            bConnect = ConnectMeter(sMeterMAC_ComPort, MeterID, sComPort)

            'MeterInfo   CommonParameter 0x51 00
            'MeterInfo   ClinicalParameter   0x51 01
            'Record  BloodPressure  0x52 00
            'Record  Temperature    0x52 01
            'Record  GeneralBloodGlucose   0x53 00
            'Record  BloodGlucose2in1   0x55 00
            'Record  GeneralBloodGlucoseU100   0x61
            If bConnect Then
                If bIsCable = Connectby.cable OrElse bIsCable = Connectby.V2_3 Then
                    Dim meterUserNo As TeldaLor.PcLink.Meter.Record.MeterUserNo = CType(UserNo, TeldaLor.PcLink.Meter.Record.MeterUserNo)
                    Dim meterinfo As TeldaLor.PcLink.Meter.Record.MeterInfo = myMeter.GetMeterInfo
                    ' ProjectNo must equal "3261" exactly. SubModel is upper-cased first, so "e"
                    ' matches as well.
                    If meterinfo.ProjectNo = "3261" AndAlso meterinfo.SubModel.ToUpper = "E" Then
                        myMeter.ClearAllRecords(TeldaLor.PcLink.Meter.Record.MeterUserNo.UserNo1)
                        myMeter.ClearAllRecords(TeldaLor.PcLink.Meter.Record.MeterUserNo.UserNo2)
                    Else
                        myMeter.ClearAllRecords(meterUserNo)
                    End If
                End If
                ' True once the clear calls return without throwing; no result from
                ' ClearAllRecords is checked.
                Return True
            Else
                ' A failed reconnect closes anything half-open and returns False.
                disConnect()
                Return bConnect
            End If
        Catch
            disConnect()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reconnects, writes dateTime to the meter clock and always disconnects. A failed connection
    ''' or an exception from SetDateTime returns False.
    ''' </summary>
    Friend Function setTime(ByVal dateTime As DateTime, ByVal sMeterID As String) As Boolean
        Dim bSet As Boolean = False
        Dim sComPort As String = ""
        bSet = ConnectMeter(sMeterMAC_ComPort, MeterID, sComPort)
        If bSet Then
            Try
                If bIsCable = Connectby.cable OrElse bIsCable = Connectby.V2_3 Then
                    myMeter.SetDateTime(dateTime)
                End If
                bSet = True
            Catch
                bSet = False
            End Try
        End If
        disConnect()
        Return bSet
    End Function


    ''' <summary>
    ''' Reconnects, reads up to DataNum records of UserNo into DT through getLastNRecord, and always
    ''' disconnects. A failed connection shows Msg_ComError and returns False with DT left
    ''' untouched. An empty or failed download sets DT to Nothing and returns False. DataNum is
    ''' narrowed to the Short N, so it must fit in a Short.
    ''' </summary>
    Friend Function DownLoad(ByVal UserNo As Byte, ByVal DataNum As Integer, ByRef DT As DataTable) As Boolean
        Dim bDown As Boolean = True
        Dim sComPort As String = ""
        bDown = ConnectMeter(sMeterMAC_ComPort, MeterID, sComPort)
        If bDown Then
            DT = getLastNRecord(DataNum, UserNo)
            If DT Is Nothing Then
                bDown = False
            End If
        Else
            System.Windows.Forms.MessageBox.Show(My.Forms.MainForm.rm.GetString("Msg_ComError"), My.Forms.MainForm.APP_Title)
        End If
        disConnect()
        Return bDown
    End Function
    ''' <param name="N">DataNum</param>
    ''' <param name="userNo">UserNum, 0 or 1 (MultiUser)</param>
    Public Function getLastNRecord(ByVal N As Short, ByVal userNo As Short) As DataTable
        ' Needs an open myMeter; callers connect first. Reads at most N records per meter user (a
        ' single user's up to 2 × N once a paired reading has been folded into the row before it)
        ' into a table whose columns are all strings. Returns Nothing after a message when the
        ' meter is empty, the library reports a negative count, or an exception occurs. A record
        ' that comes back Nothing or of unknown type shows Msg_ReadMeterData and ends reading, but
        ' the rows read so far are still returned.
        Dim bRead As Boolean = True
        ' Progress form shown while records are read. The early Nothing returns happen before it
        ' is shown, and every later exit closes it.
        Dim df As New DownLoadState()
        Dim bMultiUser As Boolean = False
        ' Columns added by name only are String columns, so every number written into a row is
        ' stored as text.
        Dim DT As New DataTable
        DT.Columns.Add("UserNo")
        DT.Columns.Add("MDate")
        DT.Columns.Add("MTime")
        DT.Columns.Add("PParasType")
        DT.Columns.Add("PParasSubType")
        DT.Columns.Add("PValue1")
        DT.Columns.Add("PValue2")
        DT.Columns.Add("PValue3")
        DT.Columns.Add("PMeterSlotType")
        DT.Columns.Add("PAPSlot")
        DT.Columns.Add("SMPType")
        DT.Columns.Add("SValue1")
        DT.Columns.Add("Note")
        DT.Columns.Add("MeterNo")
        DT.Columns.Add("SaveDTime")
        DT.Columns.Add("PMeasuredStatus")
        DT.Columns.Add("SMeasuredStatus")

        Try
            Dim dRow As DataRow
            Dim meterinfo As TeldaLor.PcLink.Meter.Record.MeterInfo = myMeter.GetMeterInfo
            Dim iMax As Integer
            Dim iMax1 As Integer = 0
            Dim iMax2 As Integer = 0


            ' For GenBgmMeter meters, spec limits come from each dt_AllMeter row whose MeterID
            ' digits equal the project number, e.g. "X4238" matches "4238".
            If TypeOf myMeter Is TeldaLor.PcLink.Meter.GenBgmMeter Then
                For Each dr As DataRow In PublicFunction.dt_AllMeter.Rows
                    If System.Text.RegularExpressions.Regex.Replace(dr("MeterID").ToString, "[^0-9]", "") = meterinfo.ProjectNo Then
                        ' MPShow becomes an 8-digit binary string, reversed so that mp(k) is bit
                        ' k. MPShow 5 gives "00000101", reversed "10100000", so mp(0) and mp(2)
                        ' are "1" and the glucose and CHOL limits are set. Values above 255 give
                        ' more digits, but only mp(0) to mp(7) are read.
                        Dim mp() As Char = Convert.ToString(Convert.ToInt32(PublicFunction.dt_SoftSetting.Rows(0)("MPShow").ToString()), 2).PadLeft(8, "0"c).ToCharArray()
                        Array.Reverse(mp)
                        If mp(0) = "1" Then
                            ' An empty cell leaves the meter's limit unchanged. Non-numeric text
                            ' makes Integer.Parse throw into the Catch, which aborts the download.
                            If dr("SpecGlucoseLow").ToString <> String.Empty Then
                                CType(myMeter, TeldaLor.PcLink.Meter.GenBgmMeter).SpecGlucoseLow = Integer.Parse(dr("SpecGlucoseLow").ToString)
                            End If
                            If dr("SpecGlucoseHigh").ToString <> String.Empty Then
                                CType(myMeter, TeldaLor.PcLink.Meter.GenBgmMeter).SpecGlucoseHigh = Integer.Parse(dr("SpecGlucoseHigh").ToString)
                            End If
                        End If
                        If mp(1) = "1" Then
                            If dr("SpecKetoneLow").ToString <> String.Empty Then
                                CType(myMeter, TeldaLor.PcLink.Meter.GenBgmMeter).SpecKetoneLow = Integer.Parse(dr("SpecKetoneLow").ToString)
                            End If
                            If dr("SpecKetoneHigh").ToString <> String.Empty Then
                                CType(myMeter, TeldaLor.PcLink.Meter.GenBgmMeter).SpecKetoneHigh = Integer.Parse(dr("SpecKetoneHigh").ToString)
                            End If
                        End If
                        If mp(2) = "1" Then
                            If dr("SpecCHOLLow").ToString <> String.Empty Then
                                CType(myMeter, TeldaLor.PcLink.Meter.GenBgmMeter).SpecCHOLLow = Integer.Parse(dr("SpecCHOLLow").ToString)
                            End If
                            If dr("SpecCHOLHigh").ToString <> String.Empty Then
                                CType(myMeter, TeldaLor.PcLink.Meter.GenBgmMeter).SpecCHOLHigh = Integer.Parse(dr("SpecCHOLHigh").ToString)
                            End If
                        End If
                        If mp(3) = "1" Then
                            If dr("SpecUALow").ToString <> String.Empty Then
                                CType(myMeter, TeldaLor.PcLink.Meter.GenBgmMeter).SpecUALow = Integer.Parse(dr("SpecUALow").ToString)
                            End If
                            If dr("SpecUAHigh").ToString <> String.Empty Then
                                CType(myMeter, TeldaLor.PcLink.Meter.GenBgmMeter).SpecUAHigh = Integer.Parse(dr("SpecUAHigh").ToString)
                            End If
                        End If
                        If mp(4) = "1" Then
                            If dr("SpecLACLow").ToString <> String.Empty Then
                                CType(myMeter, TeldaLor.PcLink.Meter.GenBgmMeter).SpecLACLow = Integer.Parse(dr("SpecLACLow").ToString)
                            End If
                            If dr("SpecLACHigh").ToString <> String.Empty Then
                                CType(myMeter, TeldaLor.PcLink.Meter.GenBgmMeter).SpecLACHigh = Integer.Parse(dr("SpecLACHigh").ToString)
                            End If
                        End If
                        If mp(5) = "1" Then
                            If dr("SpecHbLow").ToString <> String.Empty Then
                                CType(myMeter, TeldaLor.PcLink.Meter.GenBgmMeter).SpecHbLow = Integer.Parse(dr("SpecHbLow").ToString)
                            End If
                            If dr("SpecHbHigh").ToString <> String.Empty Then
                                CType(myMeter, TeldaLor.PcLink.Meter.GenBgmMeter).SpecHbHigh = Integer.Parse(dr("SpecHbHigh").ToString)
                            End If
                        End If
                        ' Bits 6 and 7 both enable the HCT limits.
                        If mp(6) = "1" OrElse mp(7) = "1" Then
                            If dr("SpecHCTLow").ToString <> String.Empty Then
                                CType(myMeter, TeldaLor.PcLink.Meter.GenBgmMeter).SpecHCTLow = Integer.Parse(dr("SpecHCTLow").ToString)
                            End If
                            If dr("SpecHCTHigh").ToString <> String.Empty Then
                                CType(myMeter, TeldaLor.PcLink.Meter.GenBgmMeter).SpecHCTHigh = Integer.Parse(dr("SpecHCTHigh").ToString)
                            End If
                        End If
                    End If
                Next
            End If
            Dim piMainUserNo As Integer = 1
            Dim piNumOfMainUser As Integer = 0
            Dim piNumOfSubUser As Integer = 0

            ' Only a 3261 with sub-model "E" is read per user; every other meter takes the
            ' single-user branch with the userNo argument.
            If meterinfo.ProjectNo = "3261" AndAlso meterinfo.SubModel.ToUpper = "E" Then
                bMultiUser = True
            End If

            If bMultiUser Then
                iMax1 = myMeter.GetRecordAmount(TeldaLor.PcLink.Meter.Record.MeterUserNo.UserNo1)
                iMax2 = myMeter.GetRecordAmount(TeldaLor.PcLink.Meter.Record.MeterUserNo.UserNo2)
                ' 0 and 65535 both mean no records: a user reporting 65535 counts as 0, and the
                ' test is then made on the sum of both users.
                If iMax1 = 65535 Then iMax1 = 0
                If iMax2 = 65535 Then iMax2 = 0
                iMax = iMax1 + iMax2
                If iMax = 0 OrElse iMax = 65535 Then
                    System.Windows.Forms.MessageBox.Show(My.Forms.MainForm.rm.GetString("Msg_NoDataInMeter"), My.Forms.MainForm.APP_Title)
                    Return Nothing
                ElseIf iMax < 0 Then
                    System.Windows.Forms.MessageBox.Show(My.Forms.MainForm.rm.GetString("Msg_DllError"), My.Forms.MainForm.APP_Title)
                    Return Nothing
                End If
                ' Each user is capped at N separately, so N = 10 with 30 and 4 records reads 10
                ' and 4. The progress maximum keeps the uncapped total, 34.
                iMax1 = Math.Min(iMax1, N)
                iMax2 = Math.Min(iMax2, N)
                df.Owner = Form.ActiveForm
                df.Label1.Text = "abc"
                df.ProgressBar1.Maximum = iMax 'totalrecord
                df.Show()
                Dim iaddindex As Integer = 0
                ' iMax1 is reused as the limit for the current user and takes iMax2's value for
                ' user 2. Exit For below leaves only the record loop, so user 2 is still read
                ' after user 1 stops early. Every row's UserNo column is 0, whichever user the row
                ' came from.
                For iUserNo As Integer = 1 To 2

                    If iUserNo = 2 Then iMax1 = iMax2

                    For i = 0 To iMax1 - 1
                        iaddindex = iaddindex + 1
                        df.setContent(My.Forms.MainForm.rm.GetString("Download") & "...")
                        dRow = DT.NewRow
                        ' Defaults for the fields the record types below do not fill. In this
                        ' per-user loop the secondary-measurement columns stay at these values,
                        ' because no folding is done here.
                        dRow("UserNo") = 0 'User No.
                        dRow("SMPType") = 0
                        dRow("SValue1") = 0
                        dRow("PAPSlot") = 0
                        dRow("Note") = String.Empty 'Meter Phread Serial No.
                        dRow("MeterNo") = 0
                        dRow("SaveDTime") = " "
                        dRow("PMeasuredStatus") = 3
                        dRow("SMeasuredStatus") = 3 '3=NULL
                        ' Index i counts from 0 within the chosen user, and the record's concrete
                        ' type decides which columns are filled.
                        Dim rec As TeldaLor.PcLink.Meter.Record.AbstractRecord = myMeter.GetRecord(i, CType(iUserNo, TeldaLor.PcLink.Meter.Record.MeterUserNo))
                        If rec IsNot Nothing Then
                            Dim dtMDateTime As DateTime
                            ' Matched on the type name. BloodGlucose2in1 must be tested before
                            ' BloodGlucose, because its name contains "BloodGlucose" and would
                            ' otherwise take the plain glucose branch.
                            If rec.GetType.ToString.Contains("BloodGlucose2in1") Then
                                Dim bg2in1 As TeldaLor.PcLink.Meter.Record.BloodGlucose2in1 = rec
                                dtMDateTime = bg2in1.MeasureDateTime
                                ' Date is written as year/MM/dd and time as HH:mm; e.g. month 3
                                ' and minute 5 give "03" and "05". Seconds are dropped, so two
                                ' readings in the same minute have equal MDate and MTime.
                                dRow("MDate") = dtMDateTime.Year & "/" & dtMDateTime.Month.ToString("00") & "/" & dtMDateTime.Day.ToString("00")
                                dRow("MTime") = dtMDateTime.Hour.ToString("00") & ":" & dtMDateTime.Minute.ToString("00")
                                ' PParasType codes used here: 0 glucose, 1 blood pressure, 2
                                ' temperature, 3 two-in-one glucose.
                                dRow("PParasType") = 3
                                dRow("PParasSubType") = CInt(bg2in1.BloodPara2).ToString
                                dRow("PMeasuredStatus") = CInt(bg2in1.MeasuredStatus)
                                dRow("PValue1") = bg2in1.Glucose.ToString
                                dRow("PValue2") = "0"
                                dRow("PValue3") = "0"
                                ' The number of BloodPara1 goes to PMeterSlotType. In the
                                ' single-user loop, a value of "3" marks a reading that is folded
                                ' into the row before it.
                                dRow("PMeterSlotType") = CInt(bg2in1.BloodPara1).ToString
                            ElseIf rec.GetType.ToString.Contains("BloodGlucose") Then
                                Dim bg As TeldaLor.PcLink.Meter.Record.BloodGlucose = rec
                                dtMDateTime = bg.MeasureDateTime
                                dRow("MDate") = dtMDateTime.Year & "/" & dtMDateTime.Month.ToString("00") & "/" & dtMDateTime.Day.ToString("00")
                                dRow("MTime") = dtMDateTime.Hour.ToString("00") & ":" & dtMDateTime.Minute.ToString("00")
                                dRow("PParasType") = 0
                                dRow("PParasSubType") = CInt(bg.BloodPara2).ToString
                                dRow("PMeasuredStatus") = CInt(bg.MeasuredStatus)
                                dRow("PValue1") = bg.Value.ToString
                                dRow("PValue2") = "0"
                                dRow("PValue3") = "0"
                                dRow("PMeterSlotType") = CInt(bg.BloodPara1).ToString
                            ElseIf rec.GetType.ToString.Contains("BloodPressure") Then
                                Dim bp As TeldaLor.PcLink.Meter.Record.BloodPressure = rec
                                dtMDateTime = bp.MeasureDateTime
                                dRow("MDate") = dtMDateTime.Year & "/" & dtMDateTime.Month.ToString("00") & "/" & dtMDateTime.Day.ToString("00")
                                dRow("MTime") = dtMDateTime.Hour.ToString("00") & ":" & dtMDateTime.Minute.ToString("00")
                                dRow("PParasType") = 1
                                dRow("PParasSubType") = "0"
                                dRow("PValue1") = bp.Systolic.ToString
                                dRow("PValue2") = bp.Diastolic.ToString
                                dRow("PValue3") = bp.Pulse.ToString
                                dRow("PMeterSlotType") = "0"
                            ElseIf rec.GetType.ToString.Contains("Temperature") Then
                                Dim t As TeldaLor.PcLink.Meter.Record.Temperature = rec
                                dtMDateTime = t.MeasureDateTime
                                dRow("MDate") = dtMDateTime.Year & "/" & dtMDateTime.Month.ToString("00") & "/" & dtMDateTime.Day.ToString("00")
                                dRow("MTime") = dtMDateTime.Hour.ToString("00") & ":" & dtMDateTime.Minute.ToString("00")
                                dRow("PParasType") = 2
                                dRow("PParasSubType") = CInt(t.ObjectType).ToString
                                ' Temperatures are stored as integer tenths, so 36.6 becomes
                                ' "366".
                                dRow("PValue1") = Convert.ToInt32(t.ObjectTemperature * 10).ToString
                                dRow("PValue2") = Convert.ToInt32(t.AmbientTemperature * 10).ToString
                                dRow("PValue3") = "0"
                                dRow("PMeterSlotType") = "0"
                            Else
                                ' Any other record type makes this read fail, which shows
                                ' Msg_ReadMeterData and ends the current record loop.
                                bRead = False
                            End If
                            If bRead Then
                                DT.Rows.Add(dRow)
                            Else
                                System.Windows.Forms.MessageBox.Show(My.Forms.MainForm.rm.GetString("Msg_ReadMeterData"), My.Forms.MainForm.APP_Title)
                                Exit For
                            End If
                        Else
                            System.Windows.Forms.MessageBox.Show(My.Forms.MainForm.rm.GetString("Msg_ReadMeterData"), My.Forms.MainForm.APP_Title)
                            Exit For
                        End If
                    Next
                Next
            Else
                If bIsCable = Connectby.cable OrElse bIsCable = Connectby.V2_3 Then
                    iMax = myMeter.GetRecordAmount(userNo)

                End If
                ' The uncapped count is kept so the code can later tell whether N cut the read
                ' short.
                Dim iMax_original As Integer = iMax
                If iMax = 0 OrElse iMax = 65535 Then
                    System.Windows.Forms.MessageBox.Show(My.Forms.MainForm.rm.GetString("Msg_NoDataInMeter"), My.Forms.MainForm.APP_Title)
                    Return Nothing
                ElseIf iMax < 0 Then
                    System.Windows.Forms.MessageBox.Show(My.Forms.MainForm.rm.GetString("Msg_DllError"), My.Forms.MainForm.APP_Title)
                    Return Nothing
                End If
                iMax = Math.Min(iMax, N)
                df.Owner = Form.ActiveForm
                df.Label1.Text = "abc"

                Dim is1in1plus As Boolean = False
                Dim bSqueezeOK As Boolean = False
                ' Applies only when N = 1 and the meter holds more than one record. With 10
                ' records and N = 1, iMax becomes 2, so a second record is read in case it folds
                ' into the first; if it does not fold, that extra row is removed after the loop.
                If iMax_original <> iMax AndAlso iMax = 1 Then
                    'if only 1 record in meter, readRecord may get 65535 error.
                    is1in1plus = True
                    iMax = iMax + 1
                End If

                df.ProgressBar1.Maximum = iMax 'totalrecord

                df.Show()
                ' A folded pair below raises iMax, at most to this bound; the loop stops at iMax.
                For i = 0 To Math.Min(iMax_original, N * 2) - 1
                    ' Example: 50 records with N = 10 give a loop bound of Min(50, 20) = 20, but
                    ' iMax starts at 10, so without a fold reading stops after index 9.
                    If i >= iMax Then Exit For

                    df.setContent(My.Forms.MainForm.rm.GetString("Download") & "...")
                    dRow = DT.NewRow
                    ' Fresh defaults for each row. SMPType, SValue1 and SMeasuredStatus change
                    ' only if the next record is folded into this row.
                    dRow("UserNo") = 0 'User No.
                    dRow("SMPType") = 0
                    dRow("SValue1") = 0
                    dRow("PAPSlot") = 0
                    dRow("Note") = String.Empty 'Meter Phread Serial No.
                    dRow("MeterNo") = 0
                    dRow("SaveDTime") = " "
                    dRow("PMeasuredStatus") = 3
                    dRow("SMeasuredStatus") = 3 '3=NULL
                    ' userNo goes straight to GetRecord, and index i runs upward from 0 within
                    ' that user.
                    Dim rec As TeldaLor.PcLink.Meter.Record.AbstractRecord = myMeter.GetRecord(i, userNo)
                    If rec IsNot Nothing Then
                        Dim dtMDateTime As DateTime
                        ' Same type dispatch and column layout as the per-user loop above.
                        If rec.GetType.ToString.Contains("BloodGlucose2in1") Then
                            Dim bg2in1 As TeldaLor.PcLink.Meter.Record.BloodGlucose2in1 = rec
                            dtMDateTime = bg2in1.MeasureDateTime
                            dRow("MDate") = dtMDateTime.Year & "/" & dtMDateTime.Month.ToString("00") & "/" & dtMDateTime.Day.ToString("00")
                            dRow("MTime") = dtMDateTime.Hour.ToString("00") & ":" & dtMDateTime.Minute.ToString("00")
                            dRow("PParasType") = 3
                            dRow("PParasSubType") = CInt(bg2in1.BloodPara2).ToString
                            dRow("PMeasuredStatus") = CInt(bg2in1.MeasuredStatus)
                            dRow("PValue1") = bg2in1.Glucose.ToString
                            dRow("PValue2") = "0"
                            dRow("PValue3") = "0"
                            dRow("PMeterSlotType") = CInt(bg2in1.BloodPara1).ToString
                        ElseIf rec.GetType.ToString.Contains("BloodGlucose") Then
                            Dim bg As TeldaLor.PcLink.Meter.Record.BloodGlucose = rec
                            dtMDateTime = bg.MeasureDateTime
                            dRow("MDate") = dtMDateTime.Year & "/" & dtMDateTime.Month.ToString("00") & "/" & dtMDateTime.Day.ToString("00")
                            dRow("MTime") = dtMDateTime.Hour.ToString("00") & ":" & dtMDateTime.Minute.ToString("00")
                            dRow("PParasType") = 0
                            dRow("PParasSubType") = CInt(bg.BloodPara2).ToString
                            dRow("PMeasuredStatus") = CInt(bg.MeasuredStatus)
                            dRow("PValue1") = bg.Value.ToString
                            dRow("PValue2") = "0"
                            dRow("PValue3") = "0"
                            dRow("PMeterSlotType") = CInt(bg.BloodPara1).ToString
                        ElseIf rec.GetType.ToString.Contains("BloodPressure") Then
                            Dim bp As TeldaLor.PcLink.Meter.Record.BloodPressure = rec
                            dtMDateTime = bp.MeasureDateTime
                            dRow("MDate") = dtMDateTime.Year & "/" & dtMDateTime.Month.ToString("00") & "/" & dtMDateTime.Day.ToString("00")
                            dRow("MTime") = dtMDateTime.Hour.ToString("00") & ":" & dtMDateTime.Minute.ToString("00")
                            dRow("PParasType") = 1
                            dRow("PParasSubType") = "0"
                            dRow("PValue1") = bp.Systolic.ToString
                            dRow("PValue2") = bp.Diastolic.ToString
                            dRow("PValue3") = bp.Pulse.ToString
                            dRow("PMeterSlotType") = "0"
                        ElseIf rec.GetType.ToString.Contains("Temperature") Then
                            Dim t As TeldaLor.PcLink.Meter.Record.Temperature = rec
                            dtMDateTime = t.MeasureDateTime
                            dRow("MDate") = dtMDateTime.Year & "/" & dtMDateTime.Month.ToString("00") & "/" & dtMDateTime.Day.ToString("00")
                            dRow("MTime") = dtMDateTime.Hour.ToString("00") & ":" & dtMDateTime.Minute.ToString("00")
                            dRow("PParasType") = 2
                            dRow("PParasSubType") = CInt(t.ObjectType).ToString
                            ' This branch sets the temperature status to 0, while the per-user
                            ' loop above leaves the default 3.
                            dRow("PMeasuredStatus") = 0
                            dRow("PValue1") = Convert.ToInt32(t.ObjectTemperature * 10).ToString
                            dRow("PValue2") = Convert.ToInt32(t.AmbientTemperature * 10).ToString
                            dRow("PValue3") = "0"
                            dRow("PMeterSlotType") = "0"
                        Else
                            bRead = False
                        End If
                        If bRead Then
                            DT.Rows.Add(dRow)
                        Else
                            System.Windows.Forms.MessageBox.Show(My.Forms.MainForm.rm.GetString("Msg_ReadMeterData"), My.Forms.MainForm.APP_Title)
                            Exit For
                        End If

                        'check if N and N+1 to squeeze 
                        If DT.Rows.Count >= 2 Then
                            ' The new row is folded into the previous one when both share MDate
                            ' and MTime and the new row's PMeterSlotType is "3". Its sub type,
                            ' value and status fill the previous row's SMPType, SValue1 and
                            ' SMeasuredStatus, and the new row is deleted. For example, a glucose
                            ' row at 08:15 followed by a slot-3 row at 08:15 with value 1.2 leaves
                            ' one row whose SValue1 is "1.2".
                            If DT.Rows(DT.Rows.Count - 2)("MDate").ToString = DT.Rows(DT.Rows.Count - 1)("MDate").ToString AndAlso
                                DT.Rows(DT.Rows.Count - 2)("MTime").ToString = DT.Rows(DT.Rows.Count - 1)("MTime").ToString Then
                                If DT.Rows(DT.Rows.Count - 1)("PMeterSlotType").ToString = "3" Then
                                    bSqueezeOK = True
                                    DT.Rows(DT.Rows.Count - 2)("SMPType") = DT.Rows(DT.Rows.Count - 1)("PParasSubType").ToString
                                    DT.Rows(DT.Rows.Count - 2)("SValue1") = DT.Rows(DT.Rows.Count - 1)("PValue1").ToString
                                    DT.Rows(DT.Rows.Count - 2)("SMeasuredStatus") = DT.Rows(DT.Rows.Count - 1)("PMeasuredStatus").ToString
                                    DT.Rows.RemoveAt(DT.Rows.Count - 1)
                                    ' When N capped the count, a fold raises iMax to twice the
                                    ' capped count, but never beyond the meter's total. 50 records
                                    ' with N = 10 give 20; 15 records with N = 10 give 15. Up to
                                    ' twice as many records may thus be read to make up for folded
                                    ' pairs.
                                    If iMax_original <> iMax Then
                                        'only last fist measure
                                        If Math.Min(iMax_original, N) * 2 > iMax_original Then
                                            iMax = iMax_original
                                        Else
                                            iMax = Math.Min(iMax_original, N) * 2
                                        End If
                                        df.ProgressBar1.Maximum = iMax
                                    End If
                                End If
                            End If
                        End If

                    Else
                        ' A Nothing record stops reading, and the rows already added are kept.
                        System.Windows.Forms.MessageBox.Show(My.Forms.MainForm.rm.GetString("Msg_ReadMeterData"), My.Forms.MainForm.APP_Title)
                        Exit For
                    End If

                Next
                ' Drops the extra record read in the N = 1 case when it did not fold, leaving one
                ' row.
                If is1in1plus AndAlso Not bSqueezeOK Then
                    'if only 1 record in meter, readRecord may get 65535 error.
                    DT.Rows.RemoveAt(DT.Rows.Count - 1)
                End If
            End If

            ' Gives the progress form half a second of message pumping before it closes.
            wait_UI(500)
            df.Close()
            Return DT
        Catch
            ' Any exception, such as a failed GetRecord or a bad spec value, shows one message,
            ' closes the link and the progress form, and returns Nothing; DownLoad then reports
            ' failure.
            System.Windows.Forms.MessageBox.Show(My.Forms.MainForm.rm.GetString("Msg_ReadMeterData"), My.Forms.MainForm.APP_Title)
            disConnect()
            df.Close()
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Busy-waits while pumping Windows messages so the forms keep repainting. iWait is compared
    ''' with the Milliseconds component of the elapsed time, which runs from 0 to 999; with 500 the
    ''' loop ends about half a second in.
    ''' </summary>
    Private Sub wait_UI(ByVal iWait As Integer)
        Dim dtStart As DateTime = DateTime.Now
        Dim tpSpan As TimeSpan
        Do
            Application.DoEvents()
            tpSpan = DateTime.Now - dtStart
        Loop Until tpSpan.Milliseconds > iWait
    End Sub

#Region "Target Range"
    ''' <summary>
    ''' Same as DownLoad, except that it first reads the meter's target ranges into the user profile
    ''' over the same connection. A target-range failure is ignored and does not stop the download.
    ''' </summary>
    Friend Function DownLoad_And_ReadTarget(ByVal UserNo As Byte, ByVal DataNum As Integer, ByRef DT As DataTable) As Boolean
        Dim bDown As Boolean = True
        Dim sComPort As String = ""
        bDown = ConnectMeter(sMeterMAC_ComPort, MeterID, sComPort)
        If bDown Then
            ReadBGTarget_no_Connect()
            DT = getLastNRecord(DataNum, UserNo)
            If DT Is Nothing Then
                bDown = False
            End If
        Else
            System.Windows.Forms.MessageBox.Show(My.Forms.MainForm.rm.GetString("Msg_ComError"), My.Forms.MainForm.APP_Title)
        End If
        disConnect()
        Return bDown
    End Function
    ''' <summary>
    ''' Needs an already-connected myMeter. It walks the MPShow bits from the lowest, with k as the
    ''' bit index passed to DB2LocalResource. For each shown measure of a supported kind, it reads
    ''' the meter's target range for timeFlag 2, 1 and 0 and saves each range that reads
    ''' successfully to the user profile. Example: MPShow 5 is "101", so measures 0 and 2 are
    ''' processed and measure 1 is skipped.
    ''' </summary>
    Friend Sub ReadBGTarget_no_Connect()
        Dim k As Integer = 0
        PublicFunction.getSoftwareSetting("MPShow")
        ' No padding is applied, so the loop runs once per binary digit; MPShow 0 gives "0" and
        ' nothing is read.
        Dim mpShowBits As String = Convert.ToString(Convert.ToInt32(PublicFunction.dt_SoftSetting.Rows(0)("MPShow").ToString()), 2)
        Do While mpShowBits.Length > 0

            If mpShowBits.Substring(mpShowBits.Length - 1, 1) = "1" Then
                Dim measure As GetDBData.Meter_Measure = PublicFunction.DB2LocalResource("MPShow", k)
                ' A measure whose name is Nothing or empty is skipped.
                If measure.Name Is Nothing OrElse measure.Name = String.Empty Then
                Else
                    Dim bSupport As Boolean = True
                    ' Only these seven kinds are read from the meter; other kinds are left alone.
                    Select Case measure.measureType
                        Case GetDBData.MeasureType.Glucose
                        Case GetDBData.MeasureType.Ketone
                        Case GetDBData.MeasureType.CHOL
                        Case GetDBData.MeasureType.UA
                        Case GetDBData.MeasureType.Lactate
                        Case GetDBData.MeasureType.Hb
                        Case GetDBData.MeasureType.HCT
                        Case Else
                            bSupport = False
                    End Select
                    If bSupport Then
                        Dim timeFlag As Integer = 2
                        ' Each of timeFlag 2, 1 and 0 selects a slot variant of the measure
                        ' through DB2LocalResource_2, and a slot without a name is skipped.
                        Do While timeFlag >= 0
                            Dim high As Integer = 0
                            Dim low As Integer = 0
                            Dim slotMeasure As GetDBData.Meter_Measure = PublicFunction.DB2LocalResource_2(measure.measureType, timeFlag, False)
                            If slotMeasure.Name Is Nothing OrElse slotMeasure.Name = String.Empty Then
                            Else
                                ' Only pass saves; fail and NoSupport leave the stored profile
                                ' unchanged. A pass implies a Gen, AC or PC type, and
                                ' getUserProfileParameters_TargetRange maps every one of those, so
                                ' no Nothing table is saved from here.
                                Select Case ReadBGTargetRange(slotMeasure.measureType, low, high)
                                    Case PublicFunction.ReadWriteTargetRange.pass
                                        PublicFunction.SaveUserProfile(getUserProfileParameters_TargetRange(slotMeasure.measureType, low, high))
                                    Case PublicFunction.ReadWriteTargetRange.fail
                                        'read error
                                    Case PublicFunction.ReadWriteTargetRange.NoSupport
                                        'no need reload
                                End Select
                            End If
                            timeFlag -= 1
                        Loop
                    End If
                End If
            End If
            ' Drops the lowest binary digit and moves k to the next bit.
            mpShowBits = mpShowBits.Substring(0, mpShowBits.Length - 1)
            k += 1
        Loop

    End Sub
    ''' <summary>read Target Range from meter</summary>
    ''' <returns>true if success</returns>
    Friend Function ReadBGTarget() As Boolean
        ' Standalone read of the target ranges over its own connection. It returns whether
        ' connecting succeeded, not whether any range was read.
        Dim bConnect As Boolean = False
        Dim sComPort As String = ""
        bConnect = ConnectMeter(sMeterMAC_ComPort, MeterID, sComPort)
        If bConnect Then
            ReadBGTarget_no_Connect()
        Else
            System.Windows.Forms.MessageBox.Show(My.Forms.MainForm.rm.GetString("Msg_ComError"), My.Forms.MainForm.APP_Title)
        End If
        disConnect()
        Return bConnect
    End Function

    ''' <summary>
    ''' Builds a Name/Value table for SaveUserProfile: a UserNo row, then a lower and an upper row
    ''' named after the measure and slot. Example: Glucose_AC with 80 and 130 gives
    ''' ("TargetBG_AC_L", "80") and ("TargetBG_AC_U", "130"). Any type outside the 21 listed returns
    ''' Nothing.
    ''' </summary>
    Private Function getUserProfileParameters_TargetRange(ByVal measureType As GetDBData.MeasureType, ByVal lowRang As Integer, ByVal highRange As Integer) As DataTable
        Dim DT As New DataTable
        DT.Columns.Add("Name", GetType(String))
        DT.Columns.Add("Value", GetType(String))

        ' The user number comes from dr_Now_UserProfile, so ranges are saved to whichever profile
        ' is current.
        DT.Rows.Add("UserNo", PublicFunction.dr_Now_UserProfile("UserNo").ToString)
        Select Case measureType
            Case GetDBData.MeasureType.Glucose_Gen
                DT.Rows.Add("TargetBG_L", lowRang.ToString)
                DT.Rows.Add("TargetBG_U", highRange.ToString)
            Case GetDBData.MeasureType.Ketone_Gen
                DT.Rows.Add("TargetKetone_L", lowRang.ToString)
                DT.Rows.Add("TargetKetone_U", highRange.ToString)
            Case GetDBData.MeasureType.CHOL_Gen
                DT.Rows.Add("TargetCHOL_L", lowRang.ToString)
                DT.Rows.Add("TargetCHOL_U", highRange.ToString)
            Case GetDBData.MeasureType.UA_Gen
                DT.Rows.Add("TargetUA_L", lowRang.ToString)
                DT.Rows.Add("TargetUA_U", highRange.ToString)
            Case GetDBData.MeasureType.Lactate_Gen
                DT.Rows.Add("TargetLAC_L", lowRang.ToString)
                DT.Rows.Add("TargetLAC_U", highRange.ToString)
            Case GetDBData.MeasureType.Hb_Gen
                DT.Rows.Add("TargetHb_L", lowRang.ToString)
                DT.Rows.Add("TargetHb_U", highRange.ToString)
            Case GetDBData.MeasureType.HCT_Gen
                DT.Rows.Add("TargetHCT_L", lowRang.ToString)
                DT.Rows.Add("TargetHCT_U", highRange.ToString)
            Case GetDBData.MeasureType.Glucose_AC
                DT.Rows.Add("TargetBG_AC_L", lowRang.ToString)
                DT.Rows.Add("TargetBG_AC_U", highRange.ToString)
            Case GetDBData.MeasureType.Ketone_AC
                DT.Rows.Add("TargetKetone_AC_L", lowRang.ToString)
                DT.Rows.Add("TargetKetone_AC_U", highRange.ToString)
            Case GetDBData.MeasureType.CHOL_AC
                DT.Rows.Add("TargetCHOL_AC_L", lowRang.ToString)
                DT.Rows.Add("TargetCHOL_AC_U", highRange.ToString)
            Case GetDBData.MeasureType.UA_AC
                DT.Rows.Add("TargetUA_AC_L", lowRang.ToString)
                DT.Rows.Add("TargetUA_AC_U", highRange.ToString)
            Case GetDBData.MeasureType.Lactate_AC
                DT.Rows.Add("TargetLAC_AC_L", lowRang.ToString)
                DT.Rows.Add("TargetLAC_AC_U", highRange.ToString)
            Case GetDBData.MeasureType.Hb_AC
                DT.Rows.Add("TargetHb_AC_L", lowRang.ToString)
                DT.Rows.Add("TargetHb_AC_U", highRange.ToString)
            Case GetDBData.MeasureType.HCT_AC
                DT.Rows.Add("TargetHCT_AC_L", lowRang.ToString)
                DT.Rows.Add("TargetHCT_AC_U", highRange.ToString)
            Case GetDBData.MeasureType.Glucose_PC
                DT.Rows.Add("TargetBG_PC_L", lowRang.ToString)
                DT.Rows.Add("TargetBG_PC_U", highRange.ToString)
            Case GetDBData.MeasureType.Ketone_PC
                DT.Rows.Add("TargetKetone_PC_L", lowRang.ToString)
                DT.Rows.Add("TargetKetone_PC_U", highRange.ToString)
            Case GetDBData.MeasureType.CHOL_PC
                DT.Rows.Add("TargetCHOL_PC_L", lowRang.ToString)
                DT.Rows.Add("TargetCHOL_PC_U", highRange.ToString)
            Case GetDBData.MeasureType.UA_PC
                DT.Rows.Add("TargetUA_PC_L", lowRang.ToString)
                DT.Rows.Add("TargetUA_PC_U", highRange.ToString)
            Case GetDBData.MeasureType.Lactate_PC
                DT.Rows.Add("TargetLAC_PC_L", lowRang.ToString)
                DT.Rows.Add("TargetLAC_PC_U", highRange.ToString)
            Case GetDBData.MeasureType.Hb_PC
                DT.Rows.Add("TargetHb_PC_L", lowRang.ToString)
                DT.Rows.Add("TargetHb_PC_U", highRange.ToString)
            Case GetDBData.MeasureType.HCT_PC
                DT.Rows.Add("TargetHCT_PC_L", lowRang.ToString)
                DT.Rows.Add("TargetHCT_PC_U", highRange.ToString)
            Case Else
                Return Nothing
        End Select
        Return DT
    End Function
    ''' <summary>
    ''' Reads one target range from the meter into lowValue and HighValue, which change only on
    ''' success. It returns NoSupport when the project number does not start with "4", when the type
    ''' is not a Gen, AC or PC measure, or when the library raises NotSupportCommand. Any other
    ''' failure, including myMeter not being a GenBgmMeter, returns fail.
    ''' </summary>
    Private Function ReadBGTargetRange(ByVal measureType As GetDBData.MeasureType, ByRef lowValue As Integer, ByRef HighValue As Integer) As PublicFunction.ReadWriteTargetRange

        Dim bReadTR As Boolean = True
        If bIsCable = Connectby.cable OrElse bIsCable = Connectby.V2_3 Then
            ' Only meters whose project number starts with "4" are asked, e.g. "4238" is and
            ' "3128" is not.
            If Not myMeter.GetMeterInfo.ProjectNo.StartsWith("4") Then
                bReadTR = False
            End If
        End If
        If Not bReadTR Then
            Return PublicFunction.ReadWriteTargetRange.NoSupport
        End If
        Dim bp As TeldaLor.PcLink.Meter.Record.BloodParameter1
        ' All seven measure kinds share one meter parameter per slot: every Gen type maps to
        ' GeneralBG, every AC type to AC and every PC type to PC. The kind itself is not sent to
        ' the meter.
        Select Case measureType
            Case GetDBData.MeasureType.Glucose_Gen, GetDBData.MeasureType.Ketone_Gen, GetDBData.MeasureType.CHOL_Gen, GetDBData.MeasureType.UA_Gen, GetDBData.MeasureType.Lactate_Gen, GetDBData.MeasureType.Hb_Gen, GetDBData.MeasureType.HCT_Gen
                bp = TeldaLor.PcLink.Meter.Record.BloodParameter1.GeneralBG
            Case GetDBData.MeasureType.Glucose_AC, GetDBData.MeasureType.Ketone_AC, GetDBData.MeasureType.CHOL_AC, GetDBData.MeasureType.UA_AC, GetDBData.MeasureType.Lactate_AC, GetDBData.MeasureType.Hb_AC, GetDBData.MeasureType.HCT_AC
                bp = TeldaLor.PcLink.Meter.Record.BloodParameter1.AC
            Case GetDBData.MeasureType.Glucose_PC, GetDBData.MeasureType.Ketone_PC, GetDBData.MeasureType.CHOL_PC, GetDBData.MeasureType.UA_PC, GetDBData.MeasureType.Lactate_PC, GetDBData.MeasureType.Hb_PC, GetDBData.MeasureType.HCT_PC
                bp = TeldaLor.PcLink.Meter.Record.BloodParameter1.PC
            Case Else
                Return PublicFunction.ReadWriteTargetRange.NoSupport
        End Select
        Dim iLow As Integer = 0
        Dim iHigh As Integer = 0
        Dim bRead As Boolean = False
        Try
            If bIsCable = Connectby.cable OrElse bIsCable = Connectby.V2_3 Then
                bRead = CType(myMeter, TeldaLor.PcLink.Meter.GenBgmMeter).ReadBGTargetRange(bp, iLow, iHigh)
            End If
        Catch ex As Exception
            ' Matched on the full exception type name. Other exceptions fall through to fail,
            ' because bRead stays False.
            If ex.GetType.ToString = "TeldaLor.PcLink.Exceptions.NotSupportCommand" Then
                Return PublicFunction.ReadWriteTargetRange.NoSupport
            End If
        End Try
        If bRead Then
            lowValue = iLow
            HighValue = iHigh
        End If
        If bRead Then
            Return PublicFunction.ReadWriteTargetRange.pass
        End If
        Return PublicFunction.ReadWriteTargetRange.fail
    End Function

    ''' <param name="DT">
    ''' Column:
    ''' BG_Type, Lower_Value, Upper_Value
    ''' </param>
    Friend Function setTaregt(ByVal DT As DataTable) As Integer
        ' Writes each row's range to the meter and returns a ReadWriteTargetRange value as an
        ' Integer. A connection failure (after Msg_ComError) and a project number not starting
        ' with "4" both return NoSupport. Rows whose BG_Type is not a Gen, AC or PC type are
        ' skipped. Pass needs at least one write, and every write must succeed. The link is always
        ' closed before returning.
        Try
            Dim bSet As Boolean = True
            Dim sComPort As String = ""
            bSet = ConnectMeter(sMeterMAC_ComPort, MeterID, sComPort)
            If Not bSet Then
                System.Windows.Forms.MessageBox.Show(My.Forms.MainForm.rm.GetString("Msg_ComError"), My.Forms.MainForm.APP_Title)
            ElseIf bIsCable = Connectby.cable OrElse bIsCable = Connectby.V2_3 Then
                If Not myMeter.GetMeterInfo.ProjectNo.StartsWith("4") Then
                    bSet = False
                End If
            End If
            ' Both a failed connection and an unsupported project number land here and return
            ' NoSupport.
            If Not bSet Then
                disConnect()
                Return PublicFunction.ReadWriteTargetRange.NoSupport
            End If
            If bSet Then
                Dim writeList As New List(Of Boolean)

                For j As Integer = 0 To DT.Rows.Count - 1
                    Dim dr As DataRow = DT.Rows(j)
                    Dim bp As TeldaLor.PcLink.Meter.Record.BloodParameter1

                    Dim bgType As Integer = Convert.ToInt32(dr("BG_Type").ToString)
                    Dim low As Integer = Convert.ToInt32(Math.Floor(Convert.ToDouble(dr("Lower_Value").ToString)))
                    Dim high As Integer = Convert.ToInt32(Math.Floor(Convert.ToDouble(dr("Upper_Value").ToString)))
                    ' BG_Type holds a MeasureType value as an integer, and only its slot (Gen, AC
                    ' or PC) reaches the meter. Two rows with the same slot therefore write the
                    ' same parameter, in row order.
                    Select Case bgType
                        Case GetDBData.MeasureType.Glucose_Gen, GetDBData.MeasureType.Ketone_Gen, GetDBData.MeasureType.CHOL_Gen, GetDBData.MeasureType.UA_Gen, GetDBData.MeasureType.Lactate_Gen, GetDBData.MeasureType.Hb_Gen, GetDBData.MeasureType.HCT_Gen
                            bp = TeldaLor.PcLink.Meter.Record.BloodParameter1.GeneralBG
                        Case GetDBData.MeasureType.Glucose_AC, GetDBData.MeasureType.Ketone_AC, GetDBData.MeasureType.CHOL_AC, GetDBData.MeasureType.UA_AC, GetDBData.MeasureType.Lactate_AC, GetDBData.MeasureType.Hb_AC, GetDBData.MeasureType.HCT_AC
                            bp = TeldaLor.PcLink.Meter.Record.BloodParameter1.AC
                        Case GetDBData.MeasureType.Glucose_PC, GetDBData.MeasureType.Ketone_PC, GetDBData.MeasureType.CHOL_PC, GetDBData.MeasureType.UA_PC, GetDBData.MeasureType.Lactate_PC, GetDBData.MeasureType.Hb_PC, GetDBData.MeasureType.HCT_PC
                            bp = TeldaLor.PcLink.Meter.Record.BloodParameter1.PC
                        Case Else
                            Continue For
                    End Select
                    If bIsCable = Connectby.cable OrElse bIsCable = Connectby.V2_3 Then
                        ' myMeter is cast to GenBgmMeter; a different meter class throws
                        ' InvalidCastException, which the Catch turns into fail.
                        writeList.Add(CType(myMeter, TeldaLor.PcLink.Meter.GenBgmMeter).WriteBGTargetRange(bp, low, high))
                    End If
                Next

                ' AND of all write results, so true, false, true gives False.
                For i As Integer = 0 To writeList.Count - 1
                    bSet = bSet AndAlso writeList(i)
                Next
                ' A run in which no row was written, such as an empty table or only unknown types,
                ' counts as fail.
                If writeList.Count = 0 Then
                    bSet = False
                End If
            End If
            disConnect()
            If bSet Then
                Return PublicFunction.ReadWriteTargetRange.pass
            End If
            Return PublicFunction.ReadWriteTargetRange.fail

        Catch ex As Exception
            disConnect()
            ' Matched by substring of the type name, so any exception type whose name contains
            ' "NotSupportCommand" returns NoSupport; every other exception returns fail.
            If ex.GetType.ToString.Contains("NotSupportCommand") Then
                Return PublicFunction.ReadWriteTargetRange.NoSupport
            End If
            Return PublicFunction.ReadWriteTargetRange.fail

        End Try

    End Function
#End Region

End Class
