' Collects the application's shared helpers as Shared members of one class: unit conversion and
' rounding of stored readings, target ranges from the current user profile, report statistics,
' localized labels, date, time and number parsing, serial-port discovery and chart-series setup.
' Much of it depends on shared state that callers must fill first: dt_SoftSetting, dt_AllMeter,
' dt_ALL_UserProfile and dr_Now_UserProfile, plus the unit and language choices in My.Settings. A
' stored value usually passes through an *ValueTransfer function, which applies a unit factor and
' a MeterRound rule (often the meter's own, from getMeterRound), then through an s*ValueTransfer
' function that formats it as text. ValueChangeByUnit carries typed input back to the stored
' scale. Database work goes through the single GetDBData instance GDBD_1, and a successful profile
' write reloads dr_Now_UserProfile so that later target lookups see the new values.
Imports System.Resources
Imports System.Runtime.InteropServices
Imports TeldaLor.PcLink.Connection

''' <summary>
''' Every field is Shared, so all forms that call in read and change the same profile row and
''' tables.
''' </summary>
NotInheritable Class PublicFunction
    ' @@@@@@@@@@@@@@@@@@@@@@@@@@@@@宣告@@@@@@@@@@@ 
    '宣告變數=======================================================
    Public Shared showName As Boolean = True
    ''' <summary>
    ''' The only GetDBData instance here; each database wrapper below hands its arguments straight
    ''' to it and returns its result or lets its exception through.
    ''' </summary>
    Private Shared GDBD_1 As GetDBData = New GetDBData()

    Public Shared WorkWidth As Int16 = 0
    Public Shared WorkHeight As Int16 = 0
    Public Shared MAX_User As Int16 = 5

    '---dailyreportcontrol====>
    Public Shared dt_SoftSetting, dt_Lang, dt_ALL_UserProfile As DataTable
    ''' <summary>
    ''' The active user's profile row. The target functions read its Target* and unit columns
    ''' directly, so it must be set before they run. SaveUserProfile and
    ''' update_Now_UserProfile_MeterConnectInfo replace it through update_Now_UserProfile after a
    ''' successful write.
    ''' </summary>
    Public Shared dr_Now_UserProfile As DataRow
    ''' <summary>
    ''' getMeterRound searches this table by its AutoNo column for each meter's MPRound, BPRound and
    ''' IrtRound codes, so it must be loaded before any report or MP_Value call.
    ''' </summary>
    Public Shared dt_AllMeter As DataTable
    Public Shared rm As ResourceManager
    ' @@@@@@@@@@@@@@@@@@@@@@@@@@@@@function@@@@@@@@@@@ 
    '資料庫===============================================================================================================
    '**'MS用語系
    Public Shared Function MeterSlotType2Lang(ByVal iSlot As Integer) As String
        ' Maps a MeterSlotType code to its label through resource keys. QC, and any code without a
        ' case, returns the initial empty string. All uses the same "RAll" key as Slot2Lang and
        ' DateRange2Lang.
        Dim sTmp As String = String.Empty
        Select Case iSlot
            Case MeterSlotType.Gen
                sTmp = MainForm.Default.rm.GetString("Gen")
            Case MeterSlotType.AC
                sTmp = MainForm.Default.rm.GetString("AC")
            Case MeterSlotType.PC
                sTmp = MainForm.Default.rm.GetString("PC")
            Case MeterSlotType.Exercise
                sTmp = MainForm.Default.rm.GetString("Exercise")
            Case MeterSlotType.BedTime
                sTmp = MainForm.Default.rm.GetString("BedTime")
            Case MeterSlotType.All
                sTmp = MainForm.Default.rm.GetString("RAll")
            Case MeterSlotType.QC
        End Select
        Return sTmp
    End Function
    ''' <summary>
    ''' Returns the user's lower target (up_Low False) or upper target (up_Low True) for a measure
    ''' type as display text. getUserProfileLoAndUp picks the profile column. For example, a stored
    ''' glucose limit of 100 shown in mmol/L becomes 100 / 18 = 5.556, which Round_4To5 rounds on
    ''' its second decimal to "5.6".
    ''' </summary>
    Public Shared Function getUserProfil_TargerRange(ByVal iType As Integer, ByVal up_Low As Boolean) As String
        Dim str As String = getUserProfileLoAndUp(iType, up_Low)

        ' HCT variants return the stored text before any conversion. Each HCT variant has a column
        ' name in getUserProfileLoAndUp, so the lookup always has a column.
        Select Case iType
            Case GetDBData.MeasureType.HCT, GetDBData.MeasureType.HCT_Gen, GetDBData.MeasureType.HCT_AC, GetDBData.MeasureType.HCT_PC
                Return dr_Now_UserProfile.Item(str).ToString()
        End Select

        ' Heart rate is also returned as stored, without a unit step.
        If iType = GetDBData.MeasureType.BP_HR Then
            Return dr_Now_UserProfile.Item(str).ToString()
        Else
            ' An empty column name means the type has no target column, and the empty string is
            ' returned as is.
            If str <> String.Empty Then
                Select Case iType
                    Case GetDBData.MeasureType.Glucose, GetDBData.MeasureType.Glucose_Gen, GetDBData.MeasureType.Glucose_AC, GetDBData.MeasureType.Glucose_PC
                        ' Each case parses the stored limit with Single.Parse under the current
                        ' culture and passes it to the display formatter of the matching measure,
                        ' so the limit reads the same way as that measure's readings.
                        str = sBGValueTransfer(Single.Parse(dr_Now_UserProfile.Item(str).ToString()), MeterRound.Round_4To5)
                    Case GetDBData.MeasureType.Ketone, GetDBData.MeasureType.Ketone_Gen, GetDBData.MeasureType.Ketone_AC, GetDBData.MeasureType.Ketone_PC
                        str = sKetoneValueTransfer(Single.Parse(dr_Now_UserProfile.Item(str).ToString()), MeterRound.Round_4To5)
                    Case GetDBData.MeasureType.CHOL, GetDBData.MeasureType.CHOL_Gen, GetDBData.MeasureType.CHOL_AC, GetDBData.MeasureType.CHOL_PC
                        str = sCHOLValueTransfer(Single.Parse(dr_Now_UserProfile.Item(str).ToString()), MeterRound.Round_4To5)
                    Case GetDBData.MeasureType.UA, GetDBData.MeasureType.UA_Gen, GetDBData.MeasureType.UA_AC, GetDBData.MeasureType.UA_PC
                        str = sUAValueTransfer(Single.Parse(dr_Now_UserProfile.Item(str).ToString()), MeterRound.Round_4To5)
                    Case GetDBData.MeasureType.Lactate, GetDBData.MeasureType.Lactate_Gen, GetDBData.MeasureType.Lactate_AC, GetDBData.MeasureType.Lactate_PC
                        str = sLACValueTransfer(Single.Parse(dr_Now_UserProfile.Item(str).ToString()), MeterRound.Round_4To5)
                    Case GetDBData.MeasureType.Hb, GetDBData.MeasureType.Hb_Gen, GetDBData.MeasureType.Hb_AC, GetDBData.MeasureType.Hb_PC
                        str = sHBValueTransfer(Single.Parse(dr_Now_UserProfile.Item(str).ToString()), MeterRound.Round_4To5)
                    Case GetDBData.MeasureType.Thermo
                        str = sThermoValueTransfer(Single.Parse(dr_Now_UserProfile.Item(str).ToString()), MeterRound.Round_4To5)
                    Case GetDBData.MeasureType.BP_Sys, GetDBData.MeasureType.BP_Dia
                        str = sBPValueTransfer(Single.Parse(dr_Now_UserProfile.Item(str).ToString()), MeterRound.Round_4To5)
                    Case Else
                End Select
            Else
                Console.WriteLine()
            End If
        End If
        Return str
    End Function
    
    ''' <summary>
    ''' Maps a SlotRange value (the eight time-of-day slots that findTimeSlot returns, plus All) to
    ''' its label. Any other value, including the 0 that findTimeSlot returns on no match, gives an
    ''' empty string.
    ''' </summary>
    Public Shared Function Slot2Lang(ByVal iSlotRange As Integer) As String
        Dim sTmp As String = String.Empty
        Select Case iSlotRange
            Case SlotRange.Morning
                sTmp = MainForm.Default.rm.GetString("UserProfile_Time1")
            Case SlotRange.Before_breakfast
                sTmp = MainForm.Default.rm.GetString("UserProfile_Time2")
            Case SlotRange.After_breakfast
                sTmp = MainForm.Default.rm.GetString("UserProfile_Time3")
            Case SlotRange.Before_lunch
                sTmp = MainForm.Default.rm.GetString("UserProfile_Time4")
            Case SlotRange.After_lunch
                sTmp = MainForm.Default.rm.GetString("UserProfile_Time5")
            Case SlotRange.Before_dinner
                sTmp = MainForm.Default.rm.GetString("UserProfile_Time6")
            Case SlotRange.After_dinner
                sTmp = MainForm.Default.rm.GetString("UserProfile_Time7")
            Case SlotRange.Night
                sTmp = MainForm.Default.rm.GetString("UserProfile_Time8")
            Case SlotRange.All
                sTmp = MainForm.Default.rm.GetString("RAll")
        End Select
        Return sTmp
    End Function
    
    ''' <summary>
    ''' Maps a DateRange choice to its label. All (99) and Userdefine (100) sit apart from the
    ''' period steps 1–4, and an unknown value gives an empty string.
    ''' </summary>
    Public Shared Function DateRange2Lang(ByVal iDateRange As Integer) As String
        Dim sTmp As String = String.Empty
        Select Case iDateRange
            Case DateRange.Month_1
                sTmp = MainForm.Default.rm.GetString("DataRange_LastMonth")
            Case DateRange.Month_2
                sTmp = MainForm.Default.rm.GetString("DataRange_Last2Month")
            Case DateRange.halfyear
                sTmp = MainForm.Default.rm.GetString("DataRange_Pasthalfyear")
            Case DateRange.year
                sTmp = MainForm.Default.rm.GetString("DataRange_Pastyear")
            Case DateRange.All
                sTmp = MainForm.Default.rm.GetString("RAll")
            Case DateRange.Userdefine
                sTmp = MainForm.Default.rm.GetString("UserDefine")
        End Select
        Return sTmp
    End Function
#Region "測量值換算"

    ''' <summary>
    ''' 換算單位後的值 string
    ''' </summary>
    ''' <param name="value">未換算的值</param>
    ''' <param name="meterRound">條件值，確認要不要用4捨5入</param>
    ''' <returns>傳回換算好的string值，可以直接顯示</returns>
    ''' <remarks></remarks>
    Friend Shared Function sBGValueTransfer(ByVal value As Single, ByVal meterRound As MeterRound) As String

        ' In mg/dL the text is the floored whole number. Other units get one decimal via "f1",
        ' which uses the current culture's separator, so the text may carry a comma. Example: a
        ' stored 99.7 gives "99" in mg/dL; in mmol/L, 99.7 / 18 = 5.539, and Round_4To5 gives
        ' "5.5".
        If My.Settings.GlucoseUnit = UnitType.mgdL Then
            Return Math.Floor(BGValueTransfer(value, meterRound)).ToString()
        Else
            Return BGValueTransfer(value, meterRound).ToString("f1")
        End If

    End Function
    ''' <summary>
    ''' Ketone, lactate, Hb and temperature text always has exactly one decimal, whatever unit is
    ''' set, because the scaling happens in the *ValueTransfer call.
    ''' </summary>
    Friend Shared Function sKetoneValueTransfer(ByVal value As Single, ByVal meterRound As MeterRound) As String
        Return KetoneValueTransfer(value, meterRound).ToString("f1")
    End Function

    Friend Shared Function sCHOLValueTransfer(ByVal value As Single, ByVal meterRound As MeterRound) As String
        If My.Settings.CHOLUnit = UnitType.mgdL Then
            Return Math.Floor(CHOLValueTransfer(value, meterRound)).ToString()
        Else
            Return CHOLValueTransfer(value, meterRound).ToString("f1")
        End If
    End Function
    ''' <summary>
    ''' In mg/dL the text uses ToString() with no format, so 6.0 prints as "6" and 6.5 as "6.5".
    ''' Other units get a fixed single decimal.
    ''' </summary>
    Friend Shared Function sUAValueTransfer(ByVal value As Single, ByVal meterRound As MeterRound) As String
        If My.Settings.UAUnit = UnitType.mgdL Then
            Return UAValueTransfer(value, meterRound).ToString()
        Else
            Return UAValueTransfer(value, meterRound).ToString("f1")
        End If
    End Function

    Friend Shared Function sLACValueTransfer(ByVal value As Single, ByVal meterRound As MeterRound) As String
        Return LACValueTransfer(value, meterRound).ToString("f1")
    End Function

    Friend Shared Function sHBValueTransfer(ByVal value As Single, ByVal meterRound As MeterRound) As String
        Return HBValueTransfer(value, meterRound).ToString("f1")
    End Function

    ''' <summary>
    ''' A stored zero stays 0 in ThermoValueTransfer, so it prints as zero with one decimal.
    ''' </summary>
    Friend Shared Function sThermoValueTransfer(ByVal value As Single, ByVal meterRound As MeterRound) As String
        Return ThermoValueTransfer(value, meterRound).ToString("f1")
    End Function

    ''' <summary>
    ''' In mmHg, ToString() prints a whole pressure without decimals. kPa text always has one
    ''' decimal: for example, 125 / 7.5 = 16.67 becomes "16.7" with Round_4To5.
    ''' </summary>
    Friend Shared Function sBPValueTransfer(ByVal value As Single, ByVal meterRound As MeterRound) As String
        If My.Settings.SBPUnit = UnitType.mmHg Then
            Return BPValueTransfer(value, meterRound).ToString()
        Else
            Return BPValueTransfer(value, meterRound).ToString("f1")
        End If
    End Function
    ''' <summary>
    ''' 換算單位後的值 single
    ''' </summary>
    ''' <param name="IValue">未換算的值</param>
    ''' <returns>傳回換算好的single值，可以直接給db</returns>
    ''' <remarks></remarks>
    Private Shared Function BGValueTransfer(ByVal IValue As Single, ByVal meterRound As MeterRound) As Single
        ' Returns the value in the user's glucose unit as a Single. mg/dL floors to a whole number
        ' by going through text (Floor, ToString, Parse). mmol/L divides by 18 and applies the
        ' chosen rule. For 100: Round_Floor gives 5.5, Round_4To5 gives 5.6, and Round_Carry (the
        ' Case Else) gives 5.6, because myRound2 carries any leftover past the first decimal.
        If My.Settings.GlucoseUnit = UnitType.mgdL Then
            Return Single.Parse(Math.Floor(IValue).ToString())
        ElseIf My.Settings.GlucoseUnit = UnitType.mmolL Then
            Select Case meterRound
                Case MeterRound.Round_Floor
                    Return myRoundFloor(IValue / 18)
                Case MeterRound.Round_4To5
                    Return Round4To5(IValue / 18)
                Case Else
                    Return myRound2(IValue / 18)
            End Select
        Else
            ' Any other glucose unit shows a message box and falls through to return 1, so callers
            ' receive 1 instead of an exception.
            MessageBox.Show("無該單位換算的公式")
        End If
        Return 1
    End Function
   
    ''' <summary>
    ''' Both ketone units start from the stored value divided by 30, and mg/dL then multiplies by
    ''' 10.4. Example: 45 gives 1.5 in mmol/L and 15.6 in mg/dL. Only Round_4To5 rounds half-up;
    ''' Round_Floor and Round_Carry both floor here.
    ''' </summary>
    Private Shared Function KetoneValueTransfer(ByVal IValue As Single, ByVal meterRound As MeterRound) As Single
        If My.Settings.KetoneUnit = UnitType.mgdL Then
            If meterRound = MeterRound.Round_4To5 Then
                Return Round4To5(IValue / 30 * 10.4F)
            Else
                Return myRoundFloor(IValue / 30 * 10.4F)
            End If

        ElseIf My.Settings.KetoneUnit = UnitType.mmolL Then
            If meterRound = MeterRound.Round_4To5 Then
                Return Round4To5(IValue / 30)
            Else
                Return myRoundFloor(IValue / 30)
            End If
        Else
            MessageBox.Show("無該單位換算的公式")
        End If
        Return 1
    End Function
    ''' <summary>
    ''' mg/dL floors to a whole number through text. mmol/L divides by 38.665: 200 gives 5.173,
    ''' which Round_4To5 turns into 5.2 and Round_Floor into 5.1.
    ''' </summary>
    Private Shared Function CHOLValueTransfer(ByVal value As Single, ByVal meterRound As MeterRound) As Single
        'mg/dl、mmol/L、umol/L
        If My.Settings.CHOLUnit = UnitType.mgdL Then
            Return Single.Parse(Math.Floor(value).ToString())
        ElseIf My.Settings.CHOLUnit = UnitType.mmolL Then
            Select Case meterRound
                Case MeterRound.Round_Floor
                    Return myRoundFloor(value / 38.665)
                Case MeterRound.Round_4To5
                    Return Round4To5(value / 38.665)
                Case Else
                    Return myRound2(value / 38.665)
            End Select
        Else
            MessageBox.Show("無該單位換算的公式")
        End If
        Return 1
    End Function
    ''' <summary>
    ''' mg/dL divides the stored value by 10, and µmol/L multiplies that quotient by 59.48. A stored
    ''' 65 becomes 6.5 mg/dL, or 386.62 µmol/L, which Round_4To5 rounds to 386.6 on its second
    ''' decimal.
    ''' </summary>
    Private Shared Function UAValueTransfer(ByVal value As Single, ByVal meterRound As MeterRound) As Single
        If My.Settings.UAUnit = UnitType.mgdL Then
            Select Case meterRound
                Case MeterRound.Round_Floor
                    Return myRoundFloor(value / 10)
                Case MeterRound.Round_4To5
                    Return Round4To5(value / 10)
                Case Else
                    Return myRound2(value / 10)
            End Select
        ElseIf My.Settings.UAUnit = UnitType.umolL Then
            Select Case meterRound
                Case MeterRound.Round_Floor
                    Return myRoundFloor(value / 10 * 59.48)
                Case MeterRound.Round_4To5
                    Return Round4To5(value / 10 * 59.48)
                Case Else
                    Return myRound2(value / 10 * 59.48)
            End Select
        Else
            MessageBox.Show("無該單位換算的公式")
        End If
        Return 1
    End Function
    ''' <summary>
    ''' Only mmol/L has a formula: the stored value divided by 9.008. For example, 18 gives 1.998,
    ''' which Round_4To5 makes 2.0 and Round_Floor 1.9. Any other lactate unit shows the message and
    ''' returns 1.
    ''' </summary>
    Private Shared Function LACValueTransfer(ByVal value As Single, ByVal meterRound As MeterRound) As Single
        'mg/dl、mmol/L
        If My.Settings.LactateUnit = UnitType.mmolL Then
            If meterRound = MeterRound.Round_4To5 Then
                Return Round4To5(value / 9.008)
            Else
                Return myRoundFloor(value / 9.008)
            End If
        Else
            MessageBox.Show("無該單位換算的公式")
        End If
        Return 1
    End Function
    ''' <summary>
    ''' Only g/dL is handled, as the stored value divided by 10 (135 gives 13.5). Other units show
    ''' the message and return 1.
    ''' </summary>
    Private Shared Function HBValueTransfer(ByVal value As Single, ByVal meterRound As MeterRound) As Single
        'g/dl
        If My.Settings.HbUnit = UnitType.gdL Then
            If meterRound = MeterRound.Round_4To5 Then
                Return Round4To5(value / 10)
            Else
                Return myRoundFloor(value / 10)
            End If
        Else
            MessageBox.Show("無該單位換算的公式")
        End If
        Return 1
    End Function
    ''' <summary>
    ''' Celsius divides the stored value by 10; Fahrenheit applies the Celsius-to-Fahrenheit formula
    ''' to that quotient. So 365 gives 36.5 °C, or 36.5 × 9 / 5 + 32 = 97.7 °F. A unit that is
    ''' neither C nor F returns 0 without a message, because f_IValueThermo keeps its initial value.
    ''' </summary>
    Friend Shared Function ThermoValueTransfer(ByVal IValue As Single, ByVal meterRound As MeterRound) As Single
        Dim f_IValueThermo As Single = 0

        ' A zero reading returns 0 at once, so it is not turned into 32 in Fahrenheit.
        If IValue = 0 Then
            Return 0
        End If
        '3343會直接量到90幾會有bug
        If My.Settings.SThermoUnit = UnitType.C Then
            If meterRound = MeterRound.Round_Floor Then
                f_IValueThermo = myRoundFloor(IValue / 10)
            ElseIf meterRound = MeterRound.Round_4To5 Then
                f_IValueThermo = Round4To5(IValue / 10)
            Else
                f_IValueThermo = myRound2(IValue / 10)
            End If
        ElseIf My.Settings.SThermoUnit = UnitType.F Then
            If meterRound = MeterRound.Round_Floor Then
                f_IValueThermo = myRoundFloor((IValue / 10) * 9 / 5 + 32)
            ElseIf meterRound = MeterRound.Round_4To5 Then
                f_IValueThermo = Round4To5((IValue / 10) * 9 / 5 + 32)
            Else
                f_IValueThermo = myRound2((IValue / 10) * 9 / 5 + 32)
            End If
        End If

        Return f_IValueThermo
    End Function
    ''' <summary>
    ''' mmHg passes the value through unrounded. kPa divides by 7.5 and rounds per meterRound: 125
    ''' gives 16.667, so 16.7 with Round_4To5, 16.6 with Round_Floor, and 16.7 with Round_Carry.
    ''' </summary>
    Friend Shared Function BPValueTransfer(ByVal IValue As Single, ByVal meterRound As MeterRound) As Single
        If My.Settings.SBPUnit = UnitType.mmHg Then
            Return IValue
        ElseIf My.Settings.SBPUnit = UnitType.Kpa Then
            If meterRound = MeterRound.Round_4To5 Then
                Return Round4To5(Convert.ToSingle(IValue / 7.5))
            ElseIf meterRound = MeterRound.Round_Floor Then
                Return myRoundFloor(Convert.ToSingle(IValue / 7.5))
            Else
                Return myRound2(Convert.ToSingle(IValue / 7.5))
            End If
        Else
            MessageBox.Show("無該單位換算的公式")
        End If
        Return 1
    End Function
#End Region

#Region "查資料庫"
    ''' <summary>
    ''' 取得所有軟體設定的參數
    ''' </summary>
    ''' <returns>datatable回傳</returns>
    ''' <remarks>無</remarks>
    Friend Shared Function getSoftwareSetting_ALL() As DataTable
        Return GDBD_1.getSoftwareSettingALL()
    End Function
    ''' <summary>
    ''' 取得所有支援的照護語系
    ''' </summary>
    ''' <returns>datatable回傳</returns>
    ''' <remarks>無</remarks>
    Friend Shared Function getLanguageName_ALL() As DataTable
        Return GDBD_1.getLanguageNameALL()
    End Function
    ''' <summary>
    ''' 取得所有UserProfile資料(該PC所有user筆數及不同設備之使用者)
    ''' </summary>
    ''' <returns>datatable回傳</returns>
    ''' <remarks>無</remarks>
    Friend Shared Function getUserProfile_ALL() As DataTable
        Return GDBD_1.getUserProfileALL()
    End Function
    ''' <summary>
    ''' 取得機器支援的項目
    ''' </summary>
    ''' <param name="Type">服務種類</param>
    ''' <returns>datatable回傳</returns>
    ''' <remarks>無</remarks>
    Friend Shared Function getSoftwareSettingSupportUnit(ByVal Type As GetDBData.MeasureType) As DataTable
        Return GDBD_1.getSoftwareSupportUnit(Type)
    End Function
    ''' <summary>
    ''' 取得DB所有的 機器代號 & AutoNo & 中文名稱
    ''' </summary>
    ''' <returns>DataTable[機器代號 & AutoNo & 中文名稱]</returns>
    ''' <remarks></remarks>
    Friend Shared Function getMeterInfo_ALL() As DataTable
        Return GDBD_1.getMeterInfo()
    End Function
    '取得機器+單位資訊
    Friend Shared Function getMeterUnitShow(ByVal sMeterID As String) As DataTable
        Return GDBD_1.getMeterInfo_UnitShow(sMeterID)
    End Function
    ''' <summary>
    ''' Userprofile 存入db的function
    ''' </summary>
    ''' <param name="DT"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function SaveUserProfile(ByVal DT As DataTable) As Boolean
        ' The function name doubles as the return variable. It first holds the EditUserProfile
        ' result and, only on success, is overwritten with whether the row could be reloaded.
        ' dr_Now_UserProfile must already be set, because its UserNo chooses the row to reload.
        SaveUserProfile = GDBD_1.EditUserProfile(DT)
        If SaveUserProfile Then
            SaveUserProfile = update_Now_UserProfile(dr_Now_UserProfile.Item("UserNo").ToString())
        End If
    End Function
    ''' <summary>
    ''' Reloads the whole profile table first, even when the user lookup then fails. On failure,
    ''' dr_Now_UserProfile keeps its previous row and False is returned. getUserProfile is queried
    ''' twice, and the second query's row is the one kept.
    ''' </summary>
    Friend Shared Function update_Now_UserProfile(ByVal UserNo As String) As Boolean

        dt_ALL_UserProfile = getUserProfile_ALL()
        If GDBD_1.getUserProfile(UserNo) IsNot Nothing Then
            dr_Now_UserProfile = GDBD_1.getUserProfile(UserNo)
            Return True
        End If
        Return False
    End Function
#Region "userprofile 用的"
    ''' <summary>
    ''' Returns the profile column that holds the lower (loORup False, suffix _L) or upper (True,
    ''' suffix _U) target for a measure type. Base and _Gen types share one column; AC and PC have
    ''' their own. BP as a whole and any unlisted type return an empty string.
    ''' </summary>
    Friend Shared Function getUserProfileLoAndUp(ByVal iType As Integer, ByVal loORup As Boolean) As String
        Dim str As String = String.Empty
        If loORup = False Then
            '---DLL_MP_UserProfile---lower
            Select Case iType
                Case GetDBData.MeasureType.Glucose, GetDBData.MeasureType.Glucose_Gen
                    str = "TargetBG_L"
                Case GetDBData.MeasureType.Ketone, GetDBData.MeasureType.Ketone_Gen
                    str = "TargetKetone_L"
                Case GetDBData.MeasureType.CHOL, GetDBData.MeasureType.CHOL_Gen
                    str = "TargetCHOL_L"
                Case GetDBData.MeasureType.UA, GetDBData.MeasureType.UA_Gen
                    str = "TargetUA_L"
                Case GetDBData.MeasureType.Lactate, GetDBData.MeasureType.Lactate_Gen
                    str = "TargetLAC_L"
                Case GetDBData.MeasureType.Hb, GetDBData.MeasureType.Hb_Gen
                    str = "TargetHb_L"
                Case GetDBData.MeasureType.HCT, GetDBData.MeasureType.HCT_Gen
                    str = "TargetHCT_L"

                    '---------BP-----None
                Case GetDBData.MeasureType.Thermo
                    str = "TargetIRT_L"

                    '-----------IRT-----None
                    '------BP_SYS/DIA/HR
                Case GetDBData.MeasureType.BP_Sys
                    str = "TargetSys_L"
                Case GetDBData.MeasureType.BP_Dia
                    str = "TargetDia_L"
                Case GetDBData.MeasureType.BP_HR
                    str = "TargetHR_L"
                Case GetDBData.MeasureType.Glucose_AC
                    str = "TargetBG_AC_L"
                Case GetDBData.MeasureType.Glucose_PC
                    str = "TargetBG_PC_L"
                Case GetDBData.MeasureType.Ketone_AC
                    str = "TargetKetone_AC_L"
                Case GetDBData.MeasureType.Ketone_PC
                    str = "TargetKetone_PC_L"
                Case GetDBData.MeasureType.CHOL_AC
                    str = "TargetCHOL_AC_L"
                Case GetDBData.MeasureType.CHOL_PC
                    str = "TargetCHOL_PC_L"
                Case GetDBData.MeasureType.UA_AC
                    str = "TargetUA_AC_L"
                Case GetDBData.MeasureType.UA_PC
                    str = "TargetUA_PC_L"
                Case GetDBData.MeasureType.Lactate_AC
                    str = "TargetLAC_AC_L"
                Case GetDBData.MeasureType.Lactate_PC
                    str = "TargetLAC_PC_L"
                Case GetDBData.MeasureType.Hb_AC
                    str = "TargetHb_AC_L"
                Case GetDBData.MeasureType.Hb_PC
                    str = "TargetHb_PC_L"

                Case GetDBData.MeasureType.HCT_AC
                    str = "TargetHCT_AC_L"
                Case GetDBData.MeasureType.HCT_PC
                    str = "TargetHCT_PC_L"

            End Select
        Else
            '---DLL_MP_UserProfile---upper
            Select Case iType
                Case GetDBData.MeasureType.Glucose, GetDBData.MeasureType.Glucose_Gen
                    str = "TargetBG_U"
                Case GetDBData.MeasureType.Ketone, GetDBData.MeasureType.Ketone_Gen
                    str = "TargetKetone_U"
                Case GetDBData.MeasureType.CHOL, GetDBData.MeasureType.CHOL_Gen
                    str = "TargetCHOL_U"
                Case GetDBData.MeasureType.UA, GetDBData.MeasureType.UA_Gen
                    str = "TargetUA_U"
                Case GetDBData.MeasureType.Lactate, GetDBData.MeasureType.Lactate_Gen
                    str = "TargetLAC_U"
                Case GetDBData.MeasureType.Hb, GetDBData.MeasureType.Hb_Gen
                    str = "TargetHb_U"
                Case GetDBData.MeasureType.HCT, GetDBData.MeasureType.HCT_Gen
                    str = "TargetHCT_U"
                    '---------BP-----None
                Case GetDBData.MeasureType.Thermo
                    str = "TargetIRT_U"
                    '-----------IRT-----None
                    '------BP_SYS/DIA/HR
                Case GetDBData.MeasureType.BP_Sys
                    str = "TargetSys_U"
                Case GetDBData.MeasureType.BP_Dia
                    str = "TargetDia_U"
                Case GetDBData.MeasureType.BP_HR
                    str = "TargetHR_U"
                Case GetDBData.MeasureType.Glucose_AC
                    str = "TargetBG_AC_U"
                Case GetDBData.MeasureType.Glucose_PC
                    str = "TargetBG_PC_U"
                Case GetDBData.MeasureType.Ketone_AC
                    str = "TargetKetone_AC_U"
                Case GetDBData.MeasureType.Ketone_PC
                    str = "TargetKetone_PC_U"
                Case GetDBData.MeasureType.CHOL_AC
                    str = "TargetCHOL_AC_U"
                Case GetDBData.MeasureType.CHOL_PC
                    str = "TargetCHOL_PC_U"
                Case GetDBData.MeasureType.UA_AC
                    str = "TargetUA_AC_U"
                Case GetDBData.MeasureType.UA_PC
                    str = "TargetUA_PC_U"
                Case GetDBData.MeasureType.Lactate_AC
                    str = "TargetLAC_AC_U"
                Case GetDBData.MeasureType.Lactate_PC
                    str = "TargetLAC_PC_U"
                Case GetDBData.MeasureType.Hb_AC
                    str = "TargetHb_AC_U"
                Case GetDBData.MeasureType.Hb_PC
                    str = "TargetHb_PC_U"

                Case GetDBData.MeasureType.HCT_AC
                    str = "TargetHCT_AC_U"
                Case GetDBData.MeasureType.HCT_PC
                    str = "TargetHCT_PC_U"
            End Select
        End If
        Return str
    End Function
#End Region

    Friend Shared Function getUserProfile_Parameter_Range(ByVal UserID As String, ByVal iType As Integer, ByVal loORup As Boolean) As String
        Return GDBD_1.getUserProfile_Parameter_Range(UserID, iType, loORup)
    End Function

    ''' <summary>
    ''' 查詢Setting內個項目數值
    ''' </summary>
    ''' <param name="dataName">Setting中的項目名稱</param>
    ''' <returns>回傳項目支援的單位datatable</returns>
    ''' <remarks></remarks>
    Friend Shared Function getSoftwareSetting(ByVal dataName As String) As DataTable
        ' Shorthand for the user-profile variant, which still lists target-slot measures that have
        ' no slot bits set.
        Return getSoftwareSetting(dataName, True)
    End Function
    ''' <summary>
    ''' Builds a Display/Value table of the measures enabled in one settings column. Each enabled
    ''' measure adds rows: target-slot measures expand through DB2LocalResource_2 into up to three
    ''' rows (general, AC, PC), BP into systolic, diastolic and heart rate, and temperature into a
    ''' single row. Value holds the MeasureType number as text.
    ''' </summary>
    Friend Shared Function getSoftwareSetting(ByVal dataName As String, ByVal bUserProfile As Boolean) As DataTable
        Dim dtShowMeasure As DataTable = New DataTable
        Dim shift As Integer = 0
        ' The column's integer is written in binary and read from its last character, so shift is
        ' the bit index. Example: MPShow = 5 is "101", giving bit 0 (glucose) and bit 2
        ' (cholesterol). A missing row or column, or non-numeric text, throws, and nothing here
        ' catches it.
        Dim result As Integer = System.Convert.ToInt32(dt_SoftSetting.Rows(0).Item(dataName).ToString())
        Dim str As String = Convert.ToString(result, 2)

        dtShowMeasure.Columns.Add("Display", GetType(String))
        dtShowMeasure.Columns.Add("Value", GetType(String))

        ' Consumes one binary digit per pass from the right until the string is empty. A value of
        ' 0 is "0" and adds no rows.
        While str.Length > 0
            If str.Substring(str.Length - 1, 1) = "1" Then
                Dim mMeasure As GetDBData.Meter_Measure = DB2LocalResource(dataName, shift)

                If mMeasure.Name IsNot Nothing AndAlso mMeasure.Name <> String.Empty Then

                    Select Case mMeasure.measureType
                        Case GetDBData.MeasureType.Glucose, GetDBData.MeasureType.Ketone,
                             GetDBData.MeasureType.CHOL, GetDBData.MeasureType.UA,
                             GetDBData.MeasureType.Lactate, GetDBData.MeasureType.Hb,
                             GetDBData.MeasureType.HCT

                            'keyword targetshow =>

                            For k As Integer = 2 To 0 Step -1
                                ' k runs 2, 1, 0, so the rows come out as general, AC, then PC.
                                ' Slots whose bit is off come back with an empty name and are
                                ' skipped.
                                Dim mnewMeasure As GetDBData.Meter_Measure = DB2LocalResource_2(mMeasure.measureType, k, bUserProfile)
                                If mnewMeasure.Name IsNot Nothing AndAlso mnewMeasure.Name <> String.Empty Then
                                    Dim dr As DataRow = dtShowMeasure.NewRow()
                                    dr("Display") = mnewMeasure.Name
                                    dr("Value") = CInt(mnewMeasure.measureType)
                                    dtShowMeasure.Rows.Add(dr)
                                End If
                            Next
                        Case GetDBData.MeasureType.BP
                            ' BP always becomes three fixed rows. The name check drops a row only
                            ' when its resource text is empty or missing.
                            For k As Integer = 0 To 2
                                Dim mnewMeasure As GetDBData.Meter_Measure = New GetDBData.Meter_Measure()
                                If k = 0 Then
                                    mnewMeasure.measureType = GetDBData.MeasureType.BP_Sys
                                    mnewMeasure.Name = MainForm.Default.rm.GetString("DataGridView_Sys")
                                End If

                                If k = 1 Then
                                    mnewMeasure.measureType = GetDBData.MeasureType.BP_Dia
                                    mnewMeasure.Name = MainForm.Default.rm.GetString("DataGridView_Dia")
                                End If

                                If k = 2 Then
                                    mnewMeasure.measureType = GetDBData.MeasureType.BP_HR
                                    mnewMeasure.Name = MainForm.Default.rm.GetString("UserProfile_Heartrate")
                                End If
                                If mnewMeasure.Name IsNot Nothing AndAlso mnewMeasure.Name <> String.Empty Then
                                    Dim dr As DataRow = dtShowMeasure.NewRow()
                                    dr("Display") = mnewMeasure.Name
                                    dr("Value") = CInt(mnewMeasure.measureType)
                                    dtShowMeasure.Rows.Add(dr)
                                End If
                            Next
                        ' Temperature has no slot variants, so the measure from DB2LocalResource
                        ' goes in unchanged.
                        Case GetDBData.MeasureType.Thermo
                            Dim dr As DataRow = dtShowMeasure.NewRow()
                            dr("Display") = mMeasure.Name
                            dr("Value") = CInt(mMeasure.measureType)
                            dtShowMeasure.Rows.Add(dr)
                        Case Else
                    End Select
                End If
            End If
            ' Drops the digit just read and moves shift to the next bit index.
            str = str.Substring(0, str.Length - 1)
            shift += 1
        End While
        Return dtShowMeasure
    End Function

    ''' <summary>
    ''' 取得 使用者目前單位設定 string
    ''' </summary>
    ''' <param name="type">word資料</param>
    ''' <returns>單位string</returns>
    Friend Shared Function getUserSetting_Unit_Name(ByVal type As Integer) As String
        ' getUnitDBName gives the profile column that stores the unit code for this type. That
        ' code, a UnitType value, is turned into its label by getUnitString.
        Dim userTmp As String = String.Empty
        If type = GetDBData.MeasureType.BP_HR Then
            '脈博無單位設定(目前)
            Return MainForm.Default.rm.GetString("BPM")
        Else
            Dim sTmp As String = GDBD_1.getUnitDBName(type)
            userTmp = PublicFunction.getUnitString(Convert.ToInt32(dr_Now_UserProfile.Item(sTmp).ToString()))
        End If
        Return userTmp
    End Function
    ''' <summary>
    ''' Reports whether a UserID clashes with a profile in dt_ALL_UserProfile. With add True every
    ''' row counts, but the scan runs only when a current profile is set, so it returns False while
    ''' dr_Now_UserProfile is Nothing. With add False the current user's own row (matched by UserNo)
    ''' is ignored, so keeping one's own ID is not a clash. With no current profile, sUserNo stays
    ''' empty and every row counts.
    ''' </summary>
    Friend Shared Function checkUserIDExist(ByVal UserID As String, ByVal add As Boolean) As Boolean
        Dim exist As Boolean = False
        'True is add
        If add Then
            If dr_Now_UserProfile IsNot Nothing Then
                For Each item As DataRow In dt_ALL_UserProfile.Rows()
                    If item.Item("UserID").ToString() = UserID Then
                        exist = True
                        Exit For
                    End If
                Next
            End If
        Else
            Dim sUserNo As String = String.Empty
            If dr_Now_UserProfile IsNot Nothing Then
                sUserNo = dr_Now_UserProfile.Item("UserNo").ToString()
            End If
            For Each item As DataRow In dt_ALL_UserProfile.Rows()
                If item.Item("UserID").ToString() = UserID AndAlso item.Item("UserNo").ToString() <> sUserNo Then
                    exist = True
                    Exit For
                End If
            Next
        End If
        Return exist
    End Function
    Friend Shared Function addUserProfile(ByVal DT As DataTable) As Boolean
        Return GDBD_1.InsertUserProfile(DT)
    End Function
    Friend Shared Function UpdateMResult(AutoNo As String, Note As String) As Boolean
        Return GDBD_1.UpdateMResult(AutoNo, Note)
    End Function
#End Region

#Region "Common Function============================================================================================================================"

    ''' <summary>
    ''' 判別是不是數字
    ''' </summary>
    ''' <param name="InputString"></param>
    ''' <returns>true false</returns>
    ''' <remarks></remarks>
    Public Shared Function IsNumeric(ByVal InputString As String) As Boolean
        Dim result As Boolean = False
        Dim d As Double
        Dim sIgnore As String = ""
        Try
            ' Languages in this list use a comma as the decimal separator, all others a period.
            ' The regex then rejects any character that is not a digit or that separator, so
            ' signs, spaces and the other separator fail. In a period language "12.5" passes,
            ' while "-3" and "1,5" fail.
            If My.Settings.SLang = MeterLingua_Language.portugues OrElse My.Settings.SLang = MeterLingua_Language.Espanol OrElse My.Settings.SLang = MeterLingua_Language.Magyar OrElse _
            My.Settings.SLang = MeterLingua_Language.Deutsch OrElse My.Settings.SLang = MeterLingua_Language.Francais OrElse My.Settings.SLang = MeterLingua_Language.Slovensk OrElse _
            My.Settings.SLang = MeterLingua_Language.Italiano OrElse My.Settings.SLang = MeterLingua_Language.Polski OrElse My.Settings.SLang = MeterLingua_Language.Nederl OrElse _
            My.Settings.SLang = MeterLingua_Language.Hebrew OrElse My.Settings.SLang = MeterLingua_Language.Romanian OrElse My.Settings.SLang = MeterLingua_Language.Croatian OrElse _
            My.Settings.SLang = MeterLingua_Language.Czech OrElse My.Settings.SLang = MeterLingua_Language.Latvian OrElse My.Settings.SLang = MeterLingua_Language.Lithuanian OrElse _
             My.Settings.SLang = MeterLingua_Language.Estonian Then
                sIgnore = "[^0-9,]"
            Else
                sIgnore = "[^0-9.]"
            End If


            ' Double.TryParse has the final say, and it uses the current culture rather than the
            ' language setting. Under a culture with a period separator, "1.2.3" passes the regex
            ' but fails here. The parsed number itself is discarded.
            If Not InputString = String.Empty AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(InputString, sIgnore) AndAlso Double.TryParse(InputString, System.Globalization.NumberStyles.Any, System.Globalization.NumberFormatInfo.CurrentInfo, d) Then
                result = True
            End If
            Return result
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 判別是不是整數
    ''' </summary>
    ''' <param name="InputString"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsWholeNumber(ByVal InputString As String) As Boolean
        ' Accepts only non-empty strings of the digits 0–9. "007" is True, while "+5", "-5" and
        ' "12.0" are False.
        Dim result As Boolean = False
        Dim d As Double
        If Not InputString = String.Empty AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(InputString, "[^0-9]") AndAlso Double.TryParse(InputString, System.Globalization.NumberStyles.Integer, System.Globalization.NumberFormatInfo.InvariantInfo, d) Then
            result = True
        End If
        Return result
    End Function


#End Region

    'for report
    Public Shared Function GetFormControlByName(ByVal srcForm As TableLayoutPanel, ByVal strName As String) As DateTimePicker
        ' Searches only the panel's direct children, not nested containers, and returns the first
        ' whose Name matches. A match that is not a DateTimePicker makes CType throw; no match
        ' returns Nothing.
        Dim i As Integer = 0
        For i = 0 To srcForm.Controls.Count - 1
            If srcForm.Controls.Item(i).Name = strName Then
                Return CType(srcForm.Controls.Item(i), DateTimePicker)
            End If

        Next
        Return Nothing
    End Function
    '---<<dailyreportcontrol
    ''' <summary>
    ''' 根據meter回報是否要寫時間
    ''' </summary>
    ''' <param name="MeterID"></param>
    ''' <returns>true can write</returns>
    Public Shared Function IfOfferUpdateTime(ByVal MeterID As String) As Boolean
        'True=Can Write
        Dim ret As Boolean = False

        ' The three listed meter IDs return False; every other ID, including an empty one, returns
        ' True. The match is on the exact string, so an ID with an extra suffix counts as another
        ' meter.
        Select Case MeterID

            Case "TD3018"
                ret = False
            Case "TD4222B"
                ret = False
            Case "TD4209A"
                ret = False
            Case Else
                ret = True
        End Select

        Return ret

    End Function
    Public Shared Function IfOfferClearData(ByVal MeterID As String) As Boolean
        'True=Can Write
        Dim ret As Boolean = False

        ' Same pattern as IfOfferUpdateTime, with two excluded meter IDs.
        If MeterID = "TD3232" OrElse MeterID = "TD3252" Then
            ret = False
        Else
            ret = True
        End If

        Return ret

    End Function
    ''' <summary>
    ''' 血糖單位換算
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <param name="roundstatus"></param>
    ''' <returns>單位換算好的值 single</returns>
    ''' <remarks></remarks>
    Public Shared Function BGValueTransfer(ByVal IValue As Single, ByVal roundstatus As Boolean) As Single
        '-------from dailyreport
        If My.Settings.GlucoseUnit = UnitType.mgdL Then
            ' Overloads the private MeterRound version through the second parameter's type. mg/dL
            ' returns the value as given, without the private version's floor. mmol/L divides by
            ' 18 and rounds half-up (True) or floors (False): 100 gives 5.6 or 5.5. Any other unit
            ' returns 1 without a message.
            Return IValue
        ElseIf My.Settings.GlucoseUnit = UnitType.mmolL Then
            If roundstatus Then
                Return Round4To5(IValue / 18)
            Else
                Return myRoundFloor(IValue / 18)
            End If
        Else
        End If
        Return 1
    End Function
    ''' <summary>
    ''' 提供用體重單位換算
    ''' </summary>
    ''' <param name="IValue">the value from db</param>
    ''' <returns>提供給sql語法用/單位轉換後的值</returns>
    ''' <remarks></remarks>
    Public Shared Function chFormValue_Weight(ByVal IValue As Single) As Single
        ' Converts stored kilograms for display. kg passes through; pounds divide by 0.45359, so
        ' 70 kg shows as about 154.32 lb, unrounded. Any other unit returns 1.
        If My.Settings.SWeightUnit = UnitType.kg Then
            Return IValue
        ElseIf My.Settings.SWeightUnit = UnitType.bounds Then
            Return Convert.ToSingle(IValue / 0.45359)
        End If

        Return 1
    End Function
    ''' <summary>
    ''' The reverse of chFormValue_Weight, for saving. kg input is rounded to one decimal on its
    ''' second digit (70.25 becomes 70.3). Pounds are multiplied by 0.45359 without rounding, so
    ''' 154.3 lb is stored as about 69.99.
    ''' </summary>
    Public Shared Function chDBValue_Weight(ByVal IValue As Single) As Single
        If My.Settings.SWeightUnit = UnitType.kg Then
            Return Round4To5(IValue)
        ElseIf My.Settings.SWeightUnit = UnitType.bounds Then
            Return Convert.ToSingle(IValue * 0.45359)
        End If

        Return 1
    End Function
    ''' <summary>
    ''' Gives the feet part of a stored centimetre height. In cm mode the value is passed through
    ''' my_NON_FLOAT_Round. In Feet_Inch mode, 170 cm becomes 66.93 inches, then 5.58 feet, which
    ''' my_NON_FLOAT_Round reduces to 5.
    ''' </summary>
    Public Shared Function chFormValue_Height_Feet(ByVal IValue As Single) As Single
        If My.Settings.SHeightUnit = UnitType.cm Then
            Return my_NON_FLOAT_Round(IValue)
        ElseIf My.Settings.SHeightUnit = UnitType.Feet_Inch Then
            Return my_NON_FLOAT_Round(Convert.ToSingle(IValue / 2.54) / 12)
        End If
        Return 1
    End Function
    ''' <summary>
    ''' (cm / 2.54) Mod 12 gives the inches left after whole feet: 66.93 Mod 12 = 6.93, which
    ''' my_NON_FLOAT_Round reduces to 6. In cm mode it returns the same value as the feet function.
    ''' </summary>
    Public Shared Function chFormValue_Height_Inch(ByVal IValue As Single) As Single
        If My.Settings.SHeightUnit = UnitType.cm Then
            Return my_NON_FLOAT_Round(IValue)
        ElseIf My.Settings.SHeightUnit = UnitType.Feet_Inch Then
            Return my_NON_FLOAT_Round(Convert.ToSingle((IValue / 2.54) Mod 12))
        End If
        Return 1
    End Function
    ''' <summary>
    ''' The reverse, for saving: feet and inches go back to centimetres as (feet × 12 + inches) ×
    ''' 2.54. So 5 ft 6 in is 167.64 cm, and a 170 cm height shown as 5 and 6 is saved back as
    ''' 167.64. In cm mode IValue2 is ignored.
    ''' </summary>
    Public Shared Function chDBValue_Height(ByVal IValue As Single, ByVal IValue2 As Single) As Single
        If My.Settings.SHeightUnit = UnitType.cm Then
            Return IValue
        ElseIf My.Settings.SHeightUnit = UnitType.Feet_Inch Then
            Return Convert.ToSingle((IValue * 12) * 2.54 + IValue2 * 2.54)
        End If
        Return 1
    End Function
    ''' <summary>
    ''' 我自創的
    ''' </summary>
    ''' <param name="m"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function my_NON_FLOAT_Round(ByVal m As Single) As Single
        ' Rounds to a whole number in two steps: first to one decimal on the second decimal digit,
        ' then down with Floor. So 5.94 becomes 5.9 and then 5, while 5.96 becomes 6.0 and then 6.
        ' Only values whose tenths digit is 9 and hundredths at least 5 move up; 5.5 still gives
        ' 5.
        Dim floatPart As Single = Microsoft.VisualBasic.Conversion.Fix(m * 100)
        Dim intPart As Single = Microsoft.VisualBasic.Conversion.Fix(m * 10)
        Dim floatPartToIntPart As Single = intPart * 10

        If (floatPart - floatPartToIntPart > 4) Then
            Return System.Convert.ToSingle(Math.Floor((intPart + 1) / 10))
        Else
            Return System.Convert.ToSingle(Math.Floor(intPart / 10))
        End If
    End Function
    ''' <summary>
    ''' 血糖用
    ''' </summary>
    ''' <param name="m"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function myRound(ByVal m As Single) As Single
        ' Truncates toward zero at one decimal: 7.89 becomes 7.8, and -7.89 becomes -7.8.
        Return Microsoft.VisualBasic.Conversion.Fix(m * 10) / 10
    End Function
    ''' <summary>
    ''' 取到小數點第二位
    ''' </summary>
    ''' <param name="m"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function myRoundFloor(ByVal m As Single) As Single
        ' Floors at one decimal, toward negative infinity: 5.59 becomes 5.5, and -5.51 becomes
        ' -5.6. The CDec step holds the Single's decimal value, so 5.6 times 10 is exactly 56 and
        ' stays 5.6. Flooring the binary 55.99999 instead would give 5.5.
        Return CType(Math.Floor(CDec(m) * 10) / 10, [Single])
    End Function
    ''' <summary>
    ''' 第二位小數有四捨五入
    ''' </summary>
    ''' <param name="m"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function myRound2(ByVal m As Single) As Single
        ' Rounds up at one decimal when anything is left past the first decimal. That is the case
        ' when m × 100, rounded to one decimal, is not a multiple of 10. Example: 5.50 gives 550,
        ' Mod 10 = 0, so 5.5; 5.51 gives 551, Mod 10 = 1, so Fix(55.1 + 1) = 56, or 5.6. This is
        ' the Round_Carry rule of MeterRound.
        Dim mm As Single
        If Round4To5(m * 100) Mod 10 = 0 Then
            mm = Microsoft.VisualBasic.Conversion.Fix(m * 10)
        Else
            mm = Microsoft.VisualBasic.Conversion.Fix(m * 10 + 1)
        End If
        Return mm / 10
    End Function
    ''' <summary>
    ''' 全4捨5入
    ''' </summary>
    ''' <param name="m"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Round4To5(ByVal m As Single) As Single
        ' Rounds half-up to one decimal, looking only at the second decimal digit of the value as
        ' a Decimal. For 6.25, 625 − 620 = 5 > 4, giving 6.3; for 6.249, 624 − 620 = 4, giving
        ' 6.2, so later digits never push a value up. Negative values move toward zero (-6.25
        ' gives -6.2). Converting to Decimal first keeps 5.6 from being read as 5.59999.
        Dim m2 As Decimal = System.Convert.ToDecimal(m)
        Dim floatPart As Decimal = Decimal.Truncate(m2 * 100)
        Dim intPart As Decimal = Decimal.Truncate(m2 * 10)
        Dim floatPartToIntPart As Decimal = intPart * 10
        Dim rValue As Decimal

        If (floatPart - floatPartToIntPart > 4) Then
            rValue = (intPart + 1) / 10
        Else
            rValue = (intPart / 10)
        End If
        Return System.Convert.ToSingle(rValue)
    End Function
    ''' <summary>
    ''' 取得現有使用者資料數
    ''' </summary>
    ''' <returns>count rows of userprofile</returns>
    ''' <remarks></remarks>
    Public Shared Function getUserCount() As Integer
        Return GDBD_1.getUserCount()
    End Function
    Public Shared Function objMetter(ByVal MNo As Int16) As Int16
        Return MNo
    End Function
    ''' <summary>
    ''' 檢查測試值是否符合範圍
    ''' </summary>
    ''' <param name="strContent"></param>
    ''' <param name="MinV"></param>
    ''' <param name="MaxV"></param>
    ''' <returns></returns>
    ''' <remarks>true or false</remarks>
    Public Shared Function CheckValueRange(ByVal strContent As String, ByVal MinV As Single, ByVal MaxV As Single) As Boolean
        ' The test is inclusive at both ends. Convert.ToSingle parses with the current culture and
        ' throws on empty or non-numeric text, which is not caught here.
        Dim testV As Single = Convert.ToSingle(strContent)
        If testV >= MinV AndAlso testV <= MaxV Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Result of getBGDisplay and getKetoneDisplay, which setBGDisplay turns into "Lo", "Hi" or a
    ''' number.
    ''' </summary>
    Public Enum BGDisplay
        normal
        lo
        hi
    End Enum

    ''' <summary>
    ''' 迴避DLL裡fixed會設定溫度，iphone5分析的數值
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getBGDisplay(ByVal value As Single) As BGDisplay
        '小於下限時顯示 20，大於上限則顯示600
        '(參考T5)
        If value < 20 Then
            ' Values exactly at either limit count as normal; only values strictly outside are lo
            ' or hi.
            Return BGDisplay.lo
        ElseIf value > 600 Then
            Return BGDisplay.hi
        End If
        Return BGDisplay.normal
    End Function
    Public Shared Function getKetoneDisplay(ByVal value As Single) As BGDisplay
        ' Same rule with the limits 3 and 240, and 3 and 240 themselves count as normal.
        If value < 3 Then
            Return BGDisplay.lo
        ElseIf value > 240 Then
            Return BGDisplay.hi
        End If
        Return BGDisplay.normal
    End Function

    Public Shared Function setBGDisplay(ByVal value As Single, ByVal roundstatus As Boolean) As String
        ' The range test runs on the value before BGValueTransfer converts it, so the limits apply
        ' in the stored scale whatever the display unit. "Lo" and "Hi" are fixed text, not
        ' resource strings. Normal values use the Boolean overload and plain ToString(): 100 in
        ' mmol/L with roundstatus True shows "5.6".
        Select Case getBGDisplay(value)
            Case BGDisplay.lo
                Return "Lo"
            Case BGDisplay.hi
                Return "Hi"
            Case Else
                Return BGValueTransfer(value, roundstatus).ToString()
        End Select

    End Function
    ''' <summary>
    ''' getRoundStatus
    ''' </summary>
    ''' <param name="meterID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getRoundStatus(ByVal meterID As String) As Boolean
        ' True only when the ID's first six characters, upper-cased, equal one fixed meter code.
        ' IDs shorter than six characters, or Nothing, make the call throw, and the Catch turns
        ' that into False.
        Try
            If meterID.Substring(0, 6).ToUpper = "TD3261" Then
                Return True
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

    '計算問題後從db抓到form
    ''' <summary>
    ''' 因為mgdl的db存到sql時會四捨五入，所以讀出來後要把差異性免掉，提供form顯示用的
    ''' </summary>
    ''' <param name="IValue"></param>
    ''' <param name="roundstatus"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function chFormValue_BG(ByVal IValue As Single, ByVal roundstatus As Boolean) As Single
        ' Same conversion as the public Boolean BGValueTransfer: mg/dL unchanged, mmol/L divided
        ' by 18 with half-up (True) or floor (False), and any other unit gives 1.
        If My.Settings.GlucoseUnit = UnitType.mgdL Then
            Return IValue
        ElseIf My.Settings.GlucoseUnit = UnitType.mmolL Then
            If roundstatus Then
                Return Round4To5(IValue / 18)
            Else
                Return myRoundFloor(IValue / 18)
            End If
        Else
            '無該單位換算的公式
        End If
        Return 1
    End Function
    ''' <summary>
    ''' Returns the raw UnitType code of the glucose setting, for example 1 for mg/dL or 2 for
    ''' mmol/L.
    ''' </summary>
    Public Shared Function getBGUnit() As Integer
        Return My.Settings.GlucoseUnit
    End Function

    ''' <summary>
    ''' Result of calStatistics. Every field, Count included, is a Single, and all are 0 when the
    ''' list is empty or the calculation fails.
    ''' </summary>
    Public Structure Statistics
        Dim AVG, MAX, MIN, Count, STD As Single
    End Structure
    ''' <summary>
    ''' Sorts the caller's list in place, so the caller sees it reordered afterward; MIN and MAX are
    ''' then the first and last items. Example: 4.0, 5.55 and 6.0 give running sums 4.0, 9.6 and
    ''' 15.6, so AVG is 5.2. The squared differences 1.44 + 0.1225 + 0.64 = 2.2025, divided by 2,
    ''' give an STD of about 1.049.
    ''' </summary>
    Public Shared Function calStatistics(ByVal list As List(Of Single)) As Statistics
        Dim sum As Single = 0
        Dim STD As Double = 0
        Dim AVG As Single = 0
        calStatistics.AVG = 0
        calStatistics.Count = 0
        calStatistics.MAX = 0
        calStatistics.MIN = 0
        calStatistics.STD = 0
        Dim countSum As Single = 0
        Try
            ' An empty list skips the work and returns the zeroed fields. A Nothing list throws on
            ' Count, and the Catch also returns zeros.
            If list.Count > 0 Then
                list.Sort()
                For Each value As Single In list
                    sum = sum + value
                    countSum = countSum + value
                    sum = Round4To5(sum)
                Next

                ' The running sum was rounded to one decimal after each addition, so AVG divides
                ' that rounded sum and can differ slightly from the exact mean.
                AVG = sum / list.Count

                ' Sample deviation: the squared differences from AVG are divided by n − 1. With
                ' one value STD stays 0, which also avoids dividing by zero.
                If list.Count > 1 Then
                    For Each vlaue1 As Single In list
                        STD = STD + (vlaue1 - AVG) ^ 2
                    Next
                    STD = Math.Sqrt(STD / (list.Count - 1))
                End If
                calStatistics.AVG = AVG
                calStatistics.MAX = list.Item(list.Count - 1)
                calStatistics.MIN = list.Item(0)
                calStatistics.Count = list.Count
                calStatistics.STD = Convert.ToSingle(STD)
            End If


            Return calStatistics
        Catch
            Return calStatistics
        End Try
    End Function
    ''' <summary>
    ''' Labels a reading from its ParasType and, for MP, its sub-parameter code. The codes are the
    ''' ones DB_MP_Convert2_DLL produces, with 6 for HCT; any other MP code gets the generic MP
    ''' label. Is2in1 is labelled as glucose, and a ParasType without a case gives an empty string.
    ''' </summary>
    Friend Shared Function getParasTypeName(ByVal ParaseType As Integer, ByVal Lib_Parameter2 As Integer) As String

        Dim sTypeName As String = ""


        '0 -----------MP 暫定
        '1-----------BP
        '2-----------IRT
        '3-----------MP
        '4-----------無效
        '5-----------2in1
        '6=========尿酸
        '7===========無效
        Select Case ParaseType
            Case ParasType.MP
                '0 = 血糖, 7 = 酮體, 9 = 膽固醇, 8 = 尿酸, 12 = 乳酸, 11 = B血紅素
                Select Case Lib_Parameter2
                    Case 0
                        'lib_Parameter = 0 = 血糖
                        sTypeName = MainForm.Default.rm.GetString("MPShow_Glucose")
                    Case 6
                        'lib_Parameter = 6 = HCT
                        sTypeName = MainForm.Default.rm.GetString("MPShow_HCT")
                    Case 7
                        sTypeName = MainForm.Default.rm.GetString("MPShow_Ketone")
                    Case 8
                        sTypeName = MainForm.Default.rm.GetString("MPShow_UA")
                    Case 9
                        sTypeName = MainForm.Default.rm.GetString("MPShow_CHOL")
                    Case 11
                        sTypeName = MainForm.Default.rm.GetString("MPShow_Hb")
                    Case 12
                        sTypeName = MainForm.Default.rm.GetString("MPShow_LAC")
                    Case Else
                        sTypeName = MainForm.Default.rm.GetString("MP")
                End Select
            Case ParasType.BP
                sTypeName = MainForm.Default.rm.GetString("BP")
            Case ParasType.IRT
                sTypeName = MainForm.Default.rm.GetString("Thermo")
            Case ParasType.Is2in1
                sTypeName = MainForm.Default.rm.GetString("MPShow_Glucose")
        End Select
        Return sTypeName
    End Function
    ''' <summary>
    ''' Gives the same labels, but the MP sub-codes follow DB_MPType order (0 glucose, 1 ketone, 2
    ''' cholesterol, 3 uric acid, 4 lactate, 5 Hb, 6 HCT), and Is2in1 returns the literal "2in1". A
    ''' DLL-style code such as 7 gets the generic MP label here.
    ''' </summary>
    Friend Shared Function getParasTypeName2(ByVal ParaseType As Integer, ByVal Lib_Parameter2 As Integer) As String
        Dim sTypeName As String = ""
        '0-----------MP 暫定
        '1-----------BP
        '2-----------IRT
        '3-----------MP
        '4-----------無效
        '5-----------2in1
        '6=========尿酸
        '7===========無效
        'keyword targetshow =>
        Select Case ParaseType
            Case ParasType.MP
                '0 = 血糖, 1 = 酮體, 2 = 膽固醇, 3 = 尿酸, 4 = 乳酸, 5 = B血紅素
                Select Case Lib_Parameter2
                    Case 0
                        'lib_Parameter = 0 = 血糖
                        sTypeName = MainForm.Default.rm.GetString("MPShow_Glucose")
                    Case 6
                        'lib_Parameter = 6 = HCT
                        sTypeName = MainForm.Default.rm.GetString("MPShow_HCT")
                    Case 1
                        sTypeName = MainForm.Default.rm.GetString("MPShow_Ketone")

                    Case 3
                        sTypeName = MainForm.Default.rm.GetString("MPShow_UA")
                    Case 2
                        sTypeName = MainForm.Default.rm.GetString("MPShow_CHOL")
                    Case 5
                        sTypeName = MainForm.Default.rm.GetString("MPShow_Hb")
                    Case 4
                        sTypeName = MainForm.Default.rm.GetString("MPShow_LAC")
                    Case Else
                        sTypeName = MainForm.Default.rm.GetString("MP")
                End Select
            Case ParasType.BP
                sTypeName = MainForm.Default.rm.GetString("BP")
            Case ParasType.IRT
                sTypeName = MainForm.Default.rm.GetString("Thermo")
            Case ParasType.Is2in1
                sTypeName = "2in1"
        End Select
        Return sTypeName
    End Function
    ''' <summary>
    ''' Finds the meter's rounding code in dt_AllMeter by AutoNo and casts it to MeterRound (0
    ''' floor, 1 half-up, 2 carry). BP and IRT read their own columns; MP, Is2in1 and any other type
    ''' read MPRound. The loop has no Exit For, so with duplicate AutoNo rows the last one wins. An
    ''' unknown meter keeps 0, which is Round_Floor.
    ''' </summary>
    Friend Shared Function getMeterRound(ByVal sMeterNo As String, ByVal MeterType As ParasType) As MeterRound
        Dim iValueType As Integer = 0
        For Each dr As DataRow In dt_AllMeter.Rows
            If dr.Item("AutoNo").ToString() = sMeterNo Then
                Select Case MeterType
                    Case ParasType.MP
                        iValueType = Convert.ToInt32(dr.Item("MPRound").ToString())
                    Case ParasType.BP
                        iValueType = Convert.ToInt32(dr.Item("BPRound").ToString())
                    Case ParasType.IRT
                        iValueType = Convert.ToInt32(dr.Item("IrtRound").ToString())
                    Case Else
                        iValueType = Convert.ToInt32(dr.Item("MPRound").ToString())
                End Select
            End If
        Next
        Return CType(iValueType, MeterRound)
    End Function
    Friend Shared Function ifDataExist(item As DataRow, ByVal UserNo As String, ByVal MeterNo As String) As Boolean
        Return GDBD_1.ifDataExist(item, UserNo, MeterNo)
    End Function
    ''' <summary>
    ''' Returns the AutoNo of the first row found for the meter ID, or an empty string when the
    ''' lookup has no rows.
    ''' </summary>
    Friend Shared Function getMeterNo(ByVal sMeterID As String) As String
        Dim sMeterNo As String = ""
        For Each dr As DataRow In GDBD_1.getMeterInfoByMeterID(sMeterID).Rows
            sMeterNo = dr.Item("AutoNo").ToString()
            Exit For
        Next
        Return sMeterNo
    End Function
    ''' <summary>
    ''' Writes the user, meter and save time into the caller's own row before inserting it, so the
    ''' row is changed even if Insert2DB then fails.
    ''' </summary>
    Friend Shared Function AddRecoed2DB(ByVal item As DataRow, ByVal UserNo As String, ByVal MeterNo As String, ByVal sNowTime As String) As Boolean
        item.Item("UserNo") = UserNo
        item.Item("MeterNo") = MeterNo
        item.Item("SaveDTime") = sNowTime
        Return GDBD_1.Insert2DB(item)
    End Function
    Friend Shared Function findTimeSlot(ByVal sTime As String) As Int16
        'sTime|15/06/08 08:34
        Dim sarr1() As String = sTime.Split(":"c)
        ' The text must split on ':' into exactly two parts, hour and minute, so "07:30" becomes
        ' 07:30 today. Any other split returns 0, and non-numeric parts make Convert.ToInt32
        ' throw.
        If Not sarr1.Length = 2 Then
            Return 0
        End If
        ' Today's date, as Convert.ToDateTime gives the bounds below, so only the time of day counts.
        Dim recoedTime As DateTime = New DateTime(DateTime.Today.Year, DateTime.Today.Month, DateTime.Today.Day, Convert.ToInt32(sarr1(0)), Convert.ToInt32(sarr1(1)), 0)
        ' There are nine boundaries: midnight, the seven SlotTime settings in order, and 23:59.
        ' Slot n covers the span after boundary n−1 up to and including boundary n; the first slot
        ' also includes midnight itself. A time equal to a setting therefore belongs to the
        ' earlier slot: with SlotTime1 at 06:00 and SlotTime2 at 08:00, 06:00 is Morning and 06:01
        ' is Before_breakfast.
        Dim dtSlotTime(8) As DateTime
        dtSlotTime(0) = Convert.ToDateTime("00:00")
        dtSlotTime(1) = Convert.ToDateTime(My.Settings.SlotTime1)
        dtSlotTime(2) = Convert.ToDateTime(My.Settings.SlotTime2)
        dtSlotTime(3) = Convert.ToDateTime(My.Settings.SlotTime3)
        dtSlotTime(4) = Convert.ToDateTime(My.Settings.SlotTime4)
        dtSlotTime(5) = Convert.ToDateTime(My.Settings.SlotTime5)
        dtSlotTime(6) = Convert.ToDateTime(My.Settings.SlotTime6)
        dtSlotTime(7) = Convert.ToDateTime(My.Settings.SlotTime7)
        dtSlotTime(8) = Convert.ToDateTime("23:59")
        If (recoedTime >= dtSlotTime(0) AndAlso recoedTime <= dtSlotTime(1)) Then
            Return SlotRange.Morning
        End If
        If (recoedTime > dtSlotTime(1) AndAlso recoedTime <= dtSlotTime(2)) Then
            Return SlotRange.Before_breakfast
        End If
        If (recoedTime > dtSlotTime(2) AndAlso recoedTime <= dtSlotTime(3)) Then
            Return SlotRange.After_breakfast
        End If
        If (recoedTime > dtSlotTime(3) AndAlso recoedTime <= dtSlotTime(4)) Then
            Return SlotRange.Before_lunch
        End If
        If (recoedTime > dtSlotTime(4) AndAlso recoedTime <= dtSlotTime(5)) Then
            Return SlotRange.After_lunch
        End If
        If (recoedTime > dtSlotTime(5) AndAlso recoedTime <= dtSlotTime(6)) Then
            Return SlotRange.Before_dinner
        End If
        If (recoedTime > dtSlotTime(6) AndAlso recoedTime <= dtSlotTime(7)) Then
            Return SlotRange.After_dinner
        End If
        If (recoedTime > dtSlotTime(7) AndAlso recoedTime <= dtSlotTime(8)) Then
            Return SlotRange.Night
        End If
        ' Reached only when no span matches, for example when the settings are not in ascending
        ' order. 0 is not a SlotRange member.
        Return 0
    End Function
    ''' <summary>
    ''' Maps a UnitType code to its label. The codes are single bit values, so a combined value such
    ''' as 3 matches no case and gives an empty string. Feet_Inch joins two labels with "/".
    ''' </summary>
    Friend Shared Function getUnitString(ByVal i As Integer) As String
        Dim str As String = String.Empty
        Select Case i
            Case UnitType.mgdL
                str = MainForm.Default.rm.GetString("BGUnit_mgdl")
            Case UnitType.mmolL
                str = MainForm.Default.rm.GetString("BGUnit_mmol")
            Case UnitType.umolL
                str = MainForm.Default.rm.GetString("BGUnit_umol")
            Case UnitType.gdL
                str = MainForm.Default.rm.GetString("BGUnit_gdl")
            Case UnitType.percentage
                str = MainForm.Default.rm.GetString("BGUnit_percent")
            Case UnitType.mmHg
                str = MainForm.Default.rm.GetString("BPUnit_mmhg")
            Case UnitType.Kpa
                str = MainForm.Default.rm.GetString("BPUnit_kpa")
            Case UnitType.C
                str = MainForm.Default.rm.GetString("Thermo_C")
            Case UnitType.F
                str = MainForm.Default.rm.GetString("Thermo_F")
            Case UnitType.cm
                str = MainForm.Default.rm.GetString("HeightUnit_cm")
            Case UnitType.Feet_Inch
                str = MainForm.Default.rm.GetString("UserProfile_feet") & "/" & MainForm.Default.rm.GetString("UserProfile_inch")
            Case UnitType.kg
                str = MainForm.Default.rm.GetString("WeightUnit_kg")
            Case UnitType.bounds
                str = MainForm.Default.rm.GetString("WeightUnit_pound")
        End Select
        Return str
    End Function
#Region ""

    ''' <summary>
    ''' Formats one MP reading as value, space, unit, choosing the measure by its sub-parameter code
    ''' (the DLL codes of DB_MP_Convert2_DLL). Glucose, uric acid and cholesterol round by the
    ''' meter's own setting from getMeterRound; ketone, Hb and lactate always floor; HCT is shown as
    ''' stored. Glucose 100 on a half-up meter in mmol/L gives "5.6" plus the mmol label.
    ''' </summary>
    Friend Shared Function MP_Value(ByVal sMeterNo As String, ByVal sBloodParameter2 As String, ByVal value As Object, ByVal MeterType As ParasType) As String
        Dim sValueText As String = String.Empty
        ' Convert.ToInt16 throws on a non-numeric code, and nothing here catches it. A numeric
        ' code without a case returns an empty string.
        Select Case Convert.ToInt16(sBloodParameter2.ToString())
            Case 0
                sValueText &= sBGValueTransfer(Convert.ToSingle(value), getMeterRound(sMeterNo, MeterType))
                sValueText &= " "
                sValueText &= getUnitString(My.Settings.GlucoseUnit)
                '==================================================
            Case 6 'HCT
                ' String.Concat appends the object's text form, so the HCT value is shown without
                ' any conversion or rounding.
                sValueText = String.Concat(sValueText, value)
                sValueText &= " "
                sValueText &= getUnitString(My.Settings.HCTUnit)
            Case 7
                sValueText &= sKetoneValueTransfer(Convert.ToSingle(value), PublicFunction.MeterRound.Round_Floor)
                sValueText &= " "
                sValueText &= getUnitString(My.Settings.KetoneUnit)
            Case 8
                sValueText &= sUAValueTransfer(Convert.ToSingle(value), getMeterRound(sMeterNo, MeterType))
                sValueText &= " "
                sValueText &= getUnitString(My.Settings.UAUnit)
            Case 9
                sValueText &= sCHOLValueTransfer(Convert.ToSingle(value), getMeterRound(sMeterNo, MeterType))
                sValueText &= " "
                sValueText &= getUnitString(My.Settings.CHOLUnit)
            Case 11
                sValueText &= sHBValueTransfer(Convert.ToSingle(value), PublicFunction.MeterRound.Round_Floor)
                sValueText &= " "
                sValueText &= getUnitString(My.Settings.HbUnit)
            Case 12
                sValueText &= sLACValueTransfer(Convert.ToSingle(value), PublicFunction.MeterRound.Round_Floor)
                sValueText &= " "
                sValueText &= getUnitString(My.Settings.LactateUnit)
        End Select

        Return sValueText
    End Function


    ''' <summary>
    ''' Numeric twin of the function above: refValue is the display string parsed back with
    ''' Convert.ToSingle, so it carries the same flooring or rounding the text shows. Both the
    ''' formatting and the parse use the current culture, so a comma separator survives the round
    ''' trip. A code without a case leaves both ByRef arguments as they were.
    ''' </summary>
    Friend Shared Sub MP_Value(ByVal sMeterNo As String, ByVal sBloodParameter2 As String, ByVal value As Object, ByVal MeterType As ParasType, ByRef refValue As Single, ByRef refUnit As String)
        Select Case Convert.ToInt16(sBloodParameter2.ToString())
            Case 0
                refValue = Convert.ToSingle(sBGValueTransfer(Convert.ToSingle(value), getMeterRound(sMeterNo, MeterType)))
                refUnit = getUnitString(My.Settings.GlucoseUnit)
                '==================================================
            Case 6 'HCT
                refValue = Convert.ToSingle(value)
                refUnit = getUnitString(My.Settings.HCTUnit)
            Case 7
                refValue = Convert.ToSingle(sKetoneValueTransfer(Convert.ToSingle(value), PublicFunction.MeterRound.Round_Floor))
                refUnit = getUnitString(My.Settings.KetoneUnit)
            Case 8
                refValue = Convert.ToSingle(sUAValueTransfer(Convert.ToSingle(value), getMeterRound(sMeterNo, MeterType)))
                refUnit = getUnitString(My.Settings.UAUnit)
            Case 9
                refValue = Convert.ToSingle(sCHOLValueTransfer(Convert.ToSingle(value), getMeterRound(sMeterNo, MeterType)))
                refUnit = getUnitString(My.Settings.CHOLUnit)
            Case 11
                refValue = Convert.ToSingle(sHBValueTransfer(Convert.ToSingle(value), PublicFunction.MeterRound.Round_Floor))
                refUnit = getUnitString(My.Settings.HbUnit)
            Case 12
                refValue = Convert.ToSingle(sLACValueTransfer(Convert.ToSingle(value), PublicFunction.MeterRound.Round_Floor))
                refUnit = getUnitString(My.Settings.LactateUnit)
        End Select

    End Sub

#End Region
    ''' <summary>
    ''' Turns a measure and a slot index k into the named entry for that target slot, reading the
    ''' measure's *_TargetShow column of dt_SoftSetting. A measure with no TargetShow column returns
    ''' the empty name at once.
    ''' </summary>
    Friend Shared Function DB2LocalResource_2(ByVal measureType As GetDBData.MeasureType, k As Integer, bUserProfile_Page As Boolean) As GetDBData.Meter_Measure
        Dim mmrealMeasure As GetDBData.Meter_Measure = New GetDBData.Meter_Measure()
        mmrealMeasure.Name = String.Empty
        Dim Keywrod_targetShow As String = String.Empty

        Select Case measureType
            Case GetDBData.MeasureType.Glucose
                Keywrod_targetShow = "Glucose_TargetShow"
            Case GetDBData.MeasureType.Ketone
                Keywrod_targetShow = "Ketone_TargetShow"
            Case GetDBData.MeasureType.CHOL
                Keywrod_targetShow = "CHOL_TargetShow"
            Case GetDBData.MeasureType.UA
                Keywrod_targetShow = "UA_TargetShow"
            Case GetDBData.MeasureType.Lactate
                Keywrod_targetShow = "Lactate_TargetShow"
            Case GetDBData.MeasureType.Hb
                Keywrod_targetShow = "Hb_TargetShow"
            Case GetDBData.MeasureType.HCT
                Keywrod_targetShow = "HCT_TargetShow"
        End Select

        If Keywrod_targetShow = String.Empty Then '防呆　傳來的值不再設定中
            Return mmrealMeasure
        End If

        ' The setting is written in binary, and Convert.ToInt32 on that string later reads the
        ' digits as a decimal number. So "101" is compared as 101, and "001" as 1.
        Dim sTargetShowBits As String = Convert.ToString(System.Convert.ToInt32(dt_SoftSetting.Rows(0).Item(Keywrod_targetShow).ToString()), 2)
        ' On the user-profile page, a measure with no slot bits set still gets one row: only the k
        ' = 2 call returns its plain name with the base MeasureType, while k = 1 and 0 return
        ' empty. Elsewhere the same setting gives no rows, because the padded "000" contains no
        ' '1'.
        If bUserProfile_Page Then
            '使用者介面要顯示是否有設定 ,還未設定的項目仍要顯示
            If System.Convert.ToInt32(sTargetShowBits) < 1 Then
                If k = 2 Then
                    Select Case measureType
                        Case GetDBData.MeasureType.Glucose
                            mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_Glucose")
                            mmrealMeasure.measureType = GetDBData.MeasureType.Glucose
                        Case GetDBData.MeasureType.Ketone
                            mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_Ketone")
                            mmrealMeasure.measureType = GetDBData.MeasureType.Ketone
                        Case GetDBData.MeasureType.CHOL
                            mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_CHOL")
                            mmrealMeasure.measureType = GetDBData.MeasureType.CHOL
                        Case GetDBData.MeasureType.UA
                            mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_UA")
                            mmrealMeasure.measureType = GetDBData.MeasureType.UA
                        Case GetDBData.MeasureType.Lactate
                            mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_LAC")
                            mmrealMeasure.measureType = GetDBData.MeasureType.Lactate
                        Case GetDBData.MeasureType.Hb
                            mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_Hb")
                            mmrealMeasure.measureType = GetDBData.MeasureType.Hb
                        Case GetDBData.MeasureType.HCT
                            mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_HCT")
                            mmrealMeasure.measureType = GetDBData.MeasureType.HCT
                    End Select
                End If

                Return mmrealMeasure

            End If
        End If

        '====================================================================
        sTargetShowBits = sTargetShowBits.PadLeft(3, "0"c)

        ' After padding to three characters, k indexes from the left: k = 0 is the 4 bit (PC), k =
        ' 1 the 2 bit (AC), and k = 2 the 1 bit (general). TargetShow 5 is "101", so PC and
        ' general appear and AC does not. Only values 0–7 give exactly three characters.
        If sTargetShowBits.Substring(k, 1) = "1" Then
            'want
            Select Case measureType
                Case GetDBData.MeasureType.Glucose
                    mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_Glucose") & " "
                    If k = 0 Then
                        mmrealMeasure.Name &= MainForm.Default.rm.GetString("PC")
                        mmrealMeasure.measureType = GetDBData.MeasureType.Glucose_PC
                    ElseIf k = 1 Then
                        mmrealMeasure.Name &= MainForm.Default.rm.GetString("AC")
                        mmrealMeasure.measureType = GetDBData.MeasureType.Glucose_AC
                    ElseIf k = 2 Then
                        ' In each measure's branch, the general suffix is left off when the
                        ' general slot is the only one set ("001" reads as 1). The row then shows
                        ' the measure name followed by a space.
                        If System.Convert.ToInt32(sTargetShowBits) <> 1 Then
                            mmrealMeasure.Name &= MainForm.Default.rm.GetString("Gen")
                        End If
                        mmrealMeasure.measureType = GetDBData.MeasureType.Glucose_Gen
                    End If
                Case GetDBData.MeasureType.Ketone
                    mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_Ketone") & " "
                    If k = 0 Then
                        mmrealMeasure.Name &= MainForm.Default.rm.GetString("PC")
                        mmrealMeasure.measureType = GetDBData.MeasureType.Ketone_PC
                    ElseIf k = 1 Then
                        mmrealMeasure.Name &= MainForm.Default.rm.GetString("AC")
                        mmrealMeasure.measureType = GetDBData.MeasureType.Ketone_AC
                    ElseIf k = 2 Then
                        If System.Convert.ToInt32(sTargetShowBits) <> 1 Then
                            mmrealMeasure.Name &= MainForm.Default.rm.GetString("Gen")
                        End If
                        mmrealMeasure.measureType = GetDBData.MeasureType.Ketone_Gen
                    End If
                Case GetDBData.MeasureType.CHOL
                    mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_CHOL") & " "
                    If k = 0 Then
                        mmrealMeasure.Name &= MainForm.Default.rm.GetString("PC")
                        mmrealMeasure.measureType = GetDBData.MeasureType.CHOL_PC
                    ElseIf k = 1 Then
                        mmrealMeasure.Name &= MainForm.Default.rm.GetString("AC")
                        mmrealMeasure.measureType = GetDBData.MeasureType.CHOL_AC
                    ElseIf k = 2 Then
                        If System.Convert.ToInt32(sTargetShowBits) <> 1 Then
                            mmrealMeasure.Name &= MainForm.Default.rm.GetString("Gen")
                        End If
                        mmrealMeasure.measureType = GetDBData.MeasureType.CHOL_Gen
                    End If
                Case GetDBData.MeasureType.UA
                    mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_UA") & " "
                    If k = 0 Then
                        mmrealMeasure.Name &= MainForm.Default.rm.GetString("PC")
                        mmrealMeasure.measureType = GetDBData.MeasureType.UA_PC
                    ElseIf k = 1 Then
                        mmrealMeasure.Name &= MainForm.Default.rm.GetString("AC")
                        mmrealMeasure.measureType = GetDBData.MeasureType.UA_AC
                    ElseIf k = 2 Then
                        If System.Convert.ToInt32(sTargetShowBits) <> 1 Then
                            mmrealMeasure.Name &= MainForm.Default.rm.GetString("Gen")
                        End If
                        mmrealMeasure.measureType = GetDBData.MeasureType.UA_Gen
                    End If
                Case GetDBData.MeasureType.Lactate
                    mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_LAC") & " "
                    If k = 0 Then
                        mmrealMeasure.Name &= MainForm.Default.rm.GetString("PC")
                        mmrealMeasure.measureType = GetDBData.MeasureType.Lactate_PC
                    ElseIf k = 1 Then
                        mmrealMeasure.Name &= MainForm.Default.rm.GetString("AC")
                        mmrealMeasure.measureType = GetDBData.MeasureType.Lactate_AC
                    ElseIf k = 2 Then
                        If System.Convert.ToInt32(sTargetShowBits) <> 1 Then
                            mmrealMeasure.Name &= MainForm.Default.rm.GetString("Gen")
                        End If
                        mmrealMeasure.measureType = GetDBData.MeasureType.Lactate_Gen
                    End If
                Case GetDBData.MeasureType.Hb
                    mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_Hb") & " "
                    If k = 0 Then
                        mmrealMeasure.Name &= MainForm.Default.rm.GetString("PC")
                        mmrealMeasure.measureType = GetDBData.MeasureType.Hb_PC
                    ElseIf k = 1 Then
                        mmrealMeasure.Name &= MainForm.Default.rm.GetString("AC")
                        mmrealMeasure.measureType = GetDBData.MeasureType.Hb_AC
                    ElseIf k = 2 Then
                        If System.Convert.ToInt32(sTargetShowBits) <> 1 Then
                            mmrealMeasure.Name &= MainForm.Default.rm.GetString("Gen")
                        End If
                        mmrealMeasure.measureType = GetDBData.MeasureType.Hb_Gen
                    End If
                Case GetDBData.MeasureType.HCT
                    mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_HCT") & " "
                    If k = 0 Then
                        mmrealMeasure.Name &= MainForm.Default.rm.GetString("PC")
                        mmrealMeasure.measureType = GetDBData.MeasureType.HCT_PC
                    ElseIf k = 1 Then
                        mmrealMeasure.Name &= MainForm.Default.rm.GetString("AC")
                        mmrealMeasure.measureType = GetDBData.MeasureType.HCT_AC
                    ElseIf k = 2 Then
                        If System.Convert.ToInt32(sTargetShowBits) <> 1 Then
                            mmrealMeasure.Name &= MainForm.Default.rm.GetString("Gen")
                        End If
                        mmrealMeasure.measureType = GetDBData.MeasureType.HCT_Gen
                    End If

            End Select

            Return mmrealMeasure

        End If
        Return mmrealMeasure
    End Function


    ''' <summary>
    ''' Names one enabled measure from a settings keyword and a bit index. For "MPShow", bits 0–6
    ''' map to glucose, ketone, cholesterol, uric acid, lactate, Hb and HCT. "BPShow" and "IRTShow"
    ''' ignore the index. An unknown keyword or index leaves Name unset, and getSoftwareSetting
    ''' checks for that before adding a row.
    ''' </summary>
    Friend Shared Function DB2LocalResource(ByVal keyword As String, ByVal i As Integer) As GetDBData.Meter_Measure
        Dim mmrealMeasure As GetDBData.Meter_Measure = New GetDBData.Meter_Measure()

        Select Case keyword
            Case "MPShow"
                Select Case i
                    Case 0
                        mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_Glucose")
                        mmrealMeasure.measureType = GetDBData.MeasureType.Glucose
                    Case 1
                        mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_Ketone")
                        mmrealMeasure.measureType = GetDBData.MeasureType.Ketone
                    Case 2
                        mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_CHOL")
                        mmrealMeasure.measureType = GetDBData.MeasureType.CHOL
                    Case 3
                        mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_UA")
                        mmrealMeasure.measureType = GetDBData.MeasureType.UA
                    Case 4
                        mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_LAC")
                        mmrealMeasure.measureType = GetDBData.MeasureType.Lactate
                    Case 5
                        mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_Hb")
                        mmrealMeasure.measureType = GetDBData.MeasureType.Hb
                    Case 6
                        mmrealMeasure.Name = MainForm.Default.rm.GetString("MPShow_HCT")
                        mmrealMeasure.measureType = GetDBData.MeasureType.HCT
                    Case Else

                End Select
            Case "BPShow"
                'BP
                mmrealMeasure.Name = MainForm.Default.rm.GetString("BP")
                mmrealMeasure.measureType = GetDBData.MeasureType.BP
            Case "IRTShow"
                'IRT
                mmrealMeasure.Name = MainForm.Default.rm.GetString("Thermo")
                mmrealMeasure.measureType = GetDBData.MeasureType.Thermo
            Case Else

        End Select
        Return mmrealMeasure
    End Function

    Friend Shared Function findData_MResult(ByVal scmd As String) As System.Data.DataTable
        Return GDBD_1.findData_MResult(scmd)
    End Function

    ''' <summary>
    ''' Maps a MetergraphType (the DB_MPType numbers 0–6) to the sub-parameter code read by
    ''' getParasTypeName and MP_Value: glucose 0, ketone 7, cholesterol 9, uric acid 8, lactate 12,
    ''' Hb 11, HCT 6. An unknown type also returns 0, the glucose code.
    ''' </summary>
    Friend Shared Function DB_MP_Convert2_DLL(ByVal iGraphType As Integer) As Integer
        Dim ireturnValue As Integer = 0
        Select Case iGraphType
            Case MetergraphType.Glucose
                ireturnValue = 0
            Case MetergraphType.Ketone
                ireturnValue = 7
            Case MetergraphType.CHOL
                ireturnValue = 9
            Case MetergraphType.UA
                ireturnValue = 8
            Case MetergraphType.Lactate
                ireturnValue = 12
            Case MetergraphType.Hb
                ireturnValue = 11
            Case MetergraphType.HCT
                ireturnValue = 6
        End Select
        Return ireturnValue
    End Function
    ''' <summary>
    ''' Decides only whether the input may contain a decimal separator, not whether it is numeric.
    ''' When pointOK is True any text is accepted; otherwise a '.' or ',' anywhere gives False.
    ''' Example: "100.5" for glucose is False in mg/dL and True in mmol/L. HCT, heart rate and types
    ''' without a case never accept a separator.
    ''' </summary>
    Friend Shared Function checkUnit_Decimal(ByVal sValue As String, ByVal iType As Integer) As Boolean
        Dim pointOK As Boolean = False
        '先判別是不是改過單位
        Select Case (iType)
            Case GetDBData.MeasureType.Glucose, GetDBData.MeasureType.Glucose_Gen, GetDBData.MeasureType.Glucose_AC, GetDBData.MeasureType.Glucose_PC
                If Not My.Settings.GlucoseUnit = UnitType.mgdL Then
                    pointOK = True
                End If

            Case GetDBData.MeasureType.Ketone, GetDBData.MeasureType.Ketone_Gen, GetDBData.MeasureType.Ketone_AC, GetDBData.MeasureType.Ketone_PC
                pointOK = True
            Case GetDBData.MeasureType.CHOL, GetDBData.MeasureType.CHOL_Gen, GetDBData.MeasureType.CHOL_AC, GetDBData.MeasureType.CHOL_PC
                If Not My.Settings.CHOLUnit = UnitType.mgdL Then
                    pointOK = True
                End If

            Case GetDBData.MeasureType.UA, GetDBData.MeasureType.UA_Gen, GetDBData.MeasureType.UA_AC, GetDBData.MeasureType.UA_PC
                pointOK = True
            Case GetDBData.MeasureType.Lactate, GetDBData.MeasureType.Lactate_Gen, GetDBData.MeasureType.Lactate_AC, GetDBData.MeasureType.Lactate_PC
                pointOK = True
            Case GetDBData.MeasureType.Hb, GetDBData.MeasureType.Hb_Gen, GetDBData.MeasureType.Hb_AC, GetDBData.MeasureType.Hb_PC
                pointOK = True
            Case GetDBData.MeasureType.HCT, GetDBData.MeasureType.HCT_Gen, GetDBData.MeasureType.HCT_AC, GetDBData.MeasureType.HCT_PC
                pointOK = False
            Case GetDBData.MeasureType.Thermo
                pointOK = True
            Case GetDBData.MeasureType.BP_Sys, GetDBData.MeasureType.BP_Dia
                If Not My.Settings.SBPUnit = UnitType.mmHg Then
                    pointOK = True
                End If

            Case GetDBData.MeasureType.BP_HR
                pointOK = False
        End Select
        If Not pointOK Then
            If sValue.IndexOf("."c) <> -1 OrElse sValue.IndexOf(","c) <> -1 Then
                Return False
            End If

            Return True
        End If
        Return True
    End Function
    ''' <summary>
    ''' Converts text typed in the display unit back to the stored scale, the reverse of the
    ''' *ValueTransfer functions. Examples: 5.6 mmol/L glucose gives 100.8; 16 kPa gives 120; 97.7
    ''' °F gives (97.7 − 32) × 5 / 9 × 10 = 365; 386.6 µmol/L uric acid gives 3866 / 59.48 = 65.
    ''' Types without a case, and units a branch does not handle, return "0".
    ''' </summary>
    Friend Shared Function ValueChangeByUnit(ByVal iType As Integer, ByVal Value As String) As String
        Dim str As String = "0"

        '先判別是不是改過單位
        Select Case iType
            Case GetDBData.MeasureType.Glucose, GetDBData.MeasureType.Glucose_Gen, GetDBData.MeasureType.Glucose_AC, GetDBData.MeasureType.Glucose_PC
                If My.Settings.GlucoseUnit = UnitType.mgdL Then
                    str = Value
                ElseIf My.Settings.GlucoseUnit = UnitType.mmolL Then
                    ' Single.Parse follows the current culture and throws on text it cannot parse,
                    ' so callers must check the input first. The result is written back with
                    ' ToString() in the same culture.
                    str = (Single.Parse(Value) * 18).ToString()
                End If

            Case GetDBData.MeasureType.Ketone, GetDBData.MeasureType.Ketone_Gen, GetDBData.MeasureType.Ketone_AC, GetDBData.MeasureType.Ketone_PC
                str = (Single.Parse(Value) * 30).ToString()
            Case GetDBData.MeasureType.CHOL, GetDBData.MeasureType.CHOL_Gen, GetDBData.MeasureType.CHOL_AC, GetDBData.MeasureType.CHOL_PC
                If My.Settings.CHOLUnit = UnitType.mgdL Then
                    str = Value
                ElseIf My.Settings.CHOLUnit = UnitType.mmolL Then
                    str = (Double.Parse(Value) * 38.665).ToString()
                End If

            Case GetDBData.MeasureType.UA, GetDBData.MeasureType.UA_Gen, GetDBData.MeasureType.UA_AC, GetDBData.MeasureType.UA_PC
                If My.Settings.UAUnit = UnitType.mgdL Then
                    str = (Single.Parse(Value) * 10).ToString()
                ElseIf My.Settings.UAUnit = UnitType.umolL Then
                    str = (Single.Parse(Value) * 10 / 59.48F).ToString()
                End If
            Case GetDBData.MeasureType.Lactate, GetDBData.MeasureType.Lactate_Gen, GetDBData.MeasureType.Lactate_AC, GetDBData.MeasureType.Lactate_PC
                str = (Single.Parse(Value) * 9.008F).ToString()
            Case GetDBData.MeasureType.Hb, GetDBData.MeasureType.Hb_Gen, GetDBData.MeasureType.Hb_AC, GetDBData.MeasureType.Hb_PC
                str = (Single.Parse(Value) * 10).ToString()
            Case GetDBData.MeasureType.HCT, GetDBData.MeasureType.HCT_Gen, GetDBData.MeasureType.HCT_AC, GetDBData.MeasureType.HCT_PC
                str = Value
            Case GetDBData.MeasureType.Thermo
                '3343會直接量到90幾會有bug
                If My.Settings.SThermoUnit = UnitType.C Then
                    str = (Single.Parse(Value) * 10).ToString()
                ElseIf My.Settings.SThermoUnit = UnitType.F Then
                    str = ((Single.Parse(Value) - 32) * 5 / 9 * 10).ToString()
                End If
            Case GetDBData.MeasureType.BP_Sys, GetDBData.MeasureType.BP_Dia
                If My.Settings.SBPUnit = UnitType.mmHg Then
                    str = Value
                End If
                If My.Settings.SBPUnit = UnitType.Kpa Then
                    str = (Single.Parse(Value) * 7.5F).ToString()
                End If
            Case GetDBData.MeasureType.BP_HR
                str = Value
        End Select
        Return str
    End Function
    Friend Shared Sub delMResultbyUserNo(ByVal UserNo As String)
        GDBD_1.delMResultbyUserNo(UserNo)
    End Sub

    Friend Shared Sub delUserProfile(ByVal UserNo As String)
        GDBD_1.delUserProfile(UserNo)
    End Sub
    ''' <summary>
    ''' Records the chosen meter connection in two places: the in-memory profile row and My.Settings
    ''' (meter, connection way, COM port). Only UserNo plus the changed columns go to
    ''' EditUserProfile, as Name/Value rows. On success the profile is reloaded from the database,
    ''' which replaces dr_Now_UserProfile; dr_Now_UserProfile must be set beforehand.
    ''' </summary>
    Friend Shared Sub update_Now_UserProfile_MeterConnectInfo(ByVal Minfo As UC_Step12.SelectMeterConnectInfo)
        dr_Now_UserProfile("MeterNo") = Minfo.sMeter_AutoNo
        My.Settings.SMeter = Convert.ToInt32(Minfo.sMeter_AutoNo)
        If Minfo.bisCable = True Then
            ' Stores the DB_ConWayShow number as text, "1" for cable and "2" for wireless, in both
            ' the row and the setting.
            dr_Now_UserProfile("ConWay") = CInt(DB_ConWayShow.Cable).ToString()
            My.Settings.SConWay = CInt(DB_ConWayShow.Cable).ToString()
        Else
            dr_Now_UserProfile("ConWay") = CInt(DB_ConWayShow.Wireless).ToString()
            My.Settings.SConWay = CInt(DB_ConWayShow.Wireless).ToString()
        End If

        dr_Now_UserProfile("MeterComPort") = Minfo.iCOM_Port.ToString()
        My.Settings.SCom = Minfo.iCOM_Port
        dr_Now_UserProfile("MeterUserNo") = Minfo.iMeterUserNo.ToString()
        Dim dt As DataTable = New DataTable()
        dt.Columns.Add("Name", GetType(String))
        dt.Columns.Add("Value", GetType(String))

        dt.Rows.Add("UserNo", dr_Now_UserProfile("UserNo").ToString())
        dt.Rows.Add("MeterNo", dr_Now_UserProfile("MeterNo").ToString())
        dt.Rows.Add("MeterUserNo", dr_Now_UserProfile("MeterUserNo").ToString())
        dt.Rows.Add("ConWay", dr_Now_UserProfile("ConWay").ToString())
        ' MeterComPort is left out of the update rows when its text is empty.
        If Not (dr_Now_UserProfile("MeterComPort").ToString() = String.Empty) Then
            dt.Rows.Add("MeterComPort", dr_Now_UserProfile("MeterComPort").ToString())
        End If

        ' Only a successful write triggers the reload. Otherwise the edited in-memory row and the
        ' settings stay as set above.
        If GDBD_1.EditUserProfile(dt) Then
            update_Now_UserProfile(dr_Now_UserProfile("UserNo").ToString())
        End If

    End Sub

    ''' <summary>
    ''' Fills the upper and lower target, in display units, for a measure. BP and temperature read
    ''' fixed profile columns and convert them; heart rate is returned as stored. Other measures
    ''' take the slot from the combo box's SelectedValue and read that slot's columns through
    ''' getTarget_2.
    ''' </summary>
    Friend Shared Sub getTarget(ByRef fTargetU As Single, ByRef fTargetL As Single, ByVal iMP As Int16, ByVal comboBox As ComboBox)

        If iMP = DB_MPType.BP_Sys Then

            fTargetU = Single.Parse(dr_Now_UserProfile("TargetSys_U").ToString())
            fTargetL = Single.Parse(dr_Now_UserProfile("TargetSys_L").ToString())
            fTargetU = BPValueTransfer(fTargetU, MeterRound.Round_4To5)
            fTargetL = BPValueTransfer(fTargetL, MeterRound.Round_4To5)
        ElseIf iMP = DB_MPType.BP_Dia Then

            fTargetU = Single.Parse(dr_Now_UserProfile("TargetDia_U").ToString())
            fTargetL = Single.Parse(dr_Now_UserProfile("TargetDia_L").ToString())
            fTargetU = BPValueTransfer(fTargetU, MeterRound.Round_4To5)
            fTargetL = BPValueTransfer(fTargetL, MeterRound.Round_4To5)
        ElseIf iMP = DB_MPType.BP_HR Then

            fTargetU = Single.Parse(dr_Now_UserProfile("TargetHR_U").ToString())
            fTargetL = Single.Parse(dr_Now_UserProfile("TargetHR_L").ToString())
        ElseIf iMP = DB_MPType.IRT Then

            fTargetU = Single.Parse(dr_Now_UserProfile("TargetIRT_U").ToString())
            fTargetL = Single.Parse(dr_Now_UserProfile("TargetIRT_L").ToString())
            fTargetU = ThermoValueTransfer(fTargetU, MeterRound.Round_4To5)
            fTargetL = ThermoValueTransfer(fTargetL, MeterRound.Round_4To5)
        Else
            Dim iSelectType As Integer = Convert.ToInt32(comboBox.SelectedValue)

            ' For All (99, the same value as MeterSlotType.All), the result is the widest range:
            ' the highest upper and the lowest lower over the slot items. Example: general 70–180,
            ' AC 80–130 and PC 90–180 give 70–180. The loop stops before the last combo item; 0
            ' and 999 are only starting values for the comparison.
            If (iSelectType = SlotRange.All) Then
                Dim fAllU As Single = 0
                Dim fAllL As Single = 999
                For k As Integer = 0 To comboBox.Items.Count() - 2
                    ' Each item's value column is the slot code passed to getTarget_2, which
                    ' overwrites fTargetU and fTargetL for that slot before they are merged.
                    getTarget_2(Int32.Parse(DirectCast(comboBox.Items(k), DataRowView)("value").ToString()), iMP, fTargetU, fTargetL)

                    If (fAllU < fTargetU) Then
                        fAllU = fTargetU
                    End If

                    If (fAllL > fTargetL) Then
                        fAllL = fTargetL
                    End If
                Next

                fTargetU = fAllU
                fTargetL = fAllL
            Else
                getTarget_2(iSelectType, iMP, fTargetU, fTargetL)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks the profile columns for a MeterSlotType and a DB_MPType, then converts them to display
    ''' units. QC, All, or a measure without a case leave both names empty, and the lookup by an
    ''' empty column name then throws from the DataRow indexer.
    ''' </summary>
    Private Shared Sub getTarget_2(ByVal iSlotType As Integer, ByVal iMP As Int16, ByRef fTargetU As Single, ByRef fTargetL As Single)
        '======================================================
        ' iSlotType = 0 / 4 / 5 ==> General
        ' iSlotType = 1 => AC
        ' iSlotType = 2 => PC
        ' iSlotType = 3 => 無此Slot
        '======================================================

        '找到iMP對應的UserProfile欄位
        Dim hiStr As String = String.Empty, loStr As String = String.Empty


        Select Case iSlotType
            Case MeterSlotType.Gen, MeterSlotType.Exercise, MeterSlotType.BedTime ' ==> General
                Select Case iMP
                    Case DB_MPType.Glucose
                        hiStr = "TargetBG_U"
                        loStr = "TargetBG_L"
                    Case DB_MPType.Ketone
                        hiStr = "TargetKetone_U"
                        loStr = "TargetKetone_L"
                    Case DB_MPType.CHOL
                        hiStr = "TargetCHOL_U"
                        loStr = "TargetCHOL_L"
                    Case DB_MPType.UA
                        hiStr = "TargetUA_U"
                        loStr = "TargetUA_L"
                    Case DB_MPType.Lactate
                        hiStr = "TargetLAC_U"
                        loStr = "TargetLAC_L"
                    Case DB_MPType.HB
                        hiStr = "TargetHb_U"
                        loStr = "TargetHb_L"
                    Case DB_MPType.HCT_Subordinate, DB_MPType.HCT_Primary
                        hiStr = "TargetHCT_U"
                        loStr = "TargetHCT_L"
                End Select

            Case MeterSlotType.AC
                Select Case iMP
                    Case DB_MPType.Glucose
                        hiStr = "TargetBG_AC_U"
                        loStr = "TargetBG_AC_L"
                    Case DB_MPType.Ketone
                        hiStr = "TargetKetone_AC_U"
                        loStr = "TargetKetone_AC_L"
                    Case DB_MPType.CHOL
                        hiStr = "TargetCHOL_AC_U"
                        loStr = "TargetCHOL_AC_L"
                    Case DB_MPType.UA
                        hiStr = "TargetUA_AC_U"
                        loStr = "TargetUA_AC_L"
                    Case DB_MPType.Lactate
                        hiStr = "TargetLAC_AC_U"
                        loStr = "TargetLAC_AC_L"
                    Case DB_MPType.HB
                        hiStr = "TargetHb_AC_U"
                        loStr = "TargetHb_AC_L"
                    Case DB_MPType.HCT_Subordinate, DB_MPType.HCT_Primary
                        hiStr = "TargetHCT_AC_U"
                        loStr = "TargetHCT_AC_L"
                End Select

            Case MeterSlotType.PC
                Select Case iMP

                    Case DB_MPType.Glucose
                        hiStr = "TargetBG_PC_U"
                        loStr = "TargetBG_PC_L"
                    Case DB_MPType.Ketone
                        hiStr = "TargetKetone_PC_U"
                        loStr = "TargetKetone_PC_L"
                    Case DB_MPType.CHOL
                        hiStr = "TargetCHOL_PC_U"
                        loStr = "TargetCHOL_PC_L"
                    Case DB_MPType.UA
                        hiStr = "TargetUA_PC_U"
                        loStr = "TargetUA_PC_L"
                    Case DB_MPType.Lactate
                        hiStr = "TargetLAC_PC_U"
                        loStr = "TargetLAC_PC_L"
                    Case DB_MPType.HB
                        hiStr = "TargetHb_PC_U"
                        loStr = "TargetHb_PC_L"
                    Case DB_MPType.HCT_Subordinate, DB_MPType.HCT_Primary
                        hiStr = "TargetHCT_PC_U"
                        loStr = "TargetHCT_PC_L"
                End Select

            Case MeterSlotType.QC
            Case MeterSlotType.All
        End Select
        ' Single.Parse uses the current culture; a DBNull target gives empty text and throws.
        fTargetU = Single.Parse(dr_Now_UserProfile(hiStr).ToString())
        fTargetL = Single.Parse(dr_Now_UserProfile(loStr).ToString())

        ' Glucose through Hb are converted with Round_4To5, so targets follow the same half-up
        ' rule as getUserProfil_TargerRange. HCT stays as stored.
        Select Case iMP
            Case DB_MPType.Glucose
                fTargetU = BGValueTransfer(fTargetU, MeterRound.Round_4To5)
                fTargetL = BGValueTransfer(fTargetL, MeterRound.Round_4To5)
            Case DB_MPType.Ketone
                fTargetU = KetoneValueTransfer(fTargetU, MeterRound.Round_4To5)
                fTargetL = KetoneValueTransfer(fTargetL, MeterRound.Round_4To5)
            Case DB_MPType.CHOL
                fTargetU = CHOLValueTransfer(fTargetU, MeterRound.Round_4To5)
                fTargetL = CHOLValueTransfer(fTargetL, MeterRound.Round_4To5)
            Case DB_MPType.UA
                fTargetU = UAValueTransfer(fTargetU, MeterRound.Round_4To5)
                fTargetL = UAValueTransfer(fTargetL, MeterRound.Round_4To5)
            Case DB_MPType.Lactate
                fTargetU = LACValueTransfer(fTargetU, MeterRound.Round_4To5)
                fTargetL = LACValueTransfer(fTargetL, MeterRound.Round_4To5)
            Case DB_MPType.HB
                fTargetU = HBValueTransfer(fTargetU, MeterRound.Round_4To5)
                fTargetL = HBValueTransfer(fTargetL, MeterRound.Round_4To5)
        End Select
    End Sub

    ''' <summary>
    ''' Variant without a slot choice, where every measure uses its general columns. HCT_Subordinate
    ''' leaves both outputs unchanged. HCT and heart rate come back as stored, and the rest are
    ''' converted with Round_4To5: a 180 mg/dL glucose upper target becomes 10.0 in mmol/L.
    ''' </summary>
    Friend Shared Sub getTarget(ByRef fTargetU As Single, ByRef fTargetL As Single, ByVal iMP As Int16)
        Select Case iMP
            Case DB_MPType.Glucose
                fTargetU = Single.Parse(dr_Now_UserProfile("TargetBG_U").ToString())
                fTargetL = Single.Parse(dr_Now_UserProfile("TargetBG_L").ToString())

                fTargetU = BGValueTransfer(fTargetU, MeterRound.Round_4To5)
                fTargetL = BGValueTransfer(fTargetL, MeterRound.Round_4To5)
            Case DB_MPType.Ketone
                fTargetU = Single.Parse(dr_Now_UserProfile("TargetKetone_U").ToString())
                fTargetL = Single.Parse(dr_Now_UserProfile("TargetKetone_L").ToString())

                fTargetU = KetoneValueTransfer(fTargetU, MeterRound.Round_4To5)
                fTargetL = KetoneValueTransfer(fTargetL, MeterRound.Round_4To5)
            Case DB_MPType.CHOL
                fTargetU = Single.Parse(dr_Now_UserProfile("TargetCHOL_U").ToString())
                fTargetL = Single.Parse(dr_Now_UserProfile("TargetCHOL_L").ToString())

                fTargetU = CHOLValueTransfer(fTargetU, MeterRound.Round_4To5)
                fTargetL = CHOLValueTransfer(fTargetL, MeterRound.Round_4To5)
            Case DB_MPType.UA
                fTargetU = Single.Parse(dr_Now_UserProfile("TargetUA_U").ToString())
                fTargetL = Single.Parse(dr_Now_UserProfile("TargetUA_L").ToString())

                fTargetU = UAValueTransfer(fTargetU, MeterRound.Round_4To5)
                fTargetL = UAValueTransfer(fTargetL, MeterRound.Round_4To5)
            Case DB_MPType.Lactate
                fTargetU = Single.Parse(dr_Now_UserProfile("TargetLAC_U").ToString())
                fTargetL = Single.Parse(dr_Now_UserProfile("TargetLAC_L").ToString())

                fTargetU = LACValueTransfer(fTargetU, MeterRound.Round_4To5)
                fTargetL = LACValueTransfer(fTargetL, MeterRound.Round_4To5)
            Case DB_MPType.HB
                fTargetU = Single.Parse(dr_Now_UserProfile("TargetHb_U").ToString())
                fTargetL = Single.Parse(dr_Now_UserProfile("TargetHb_L").ToString())

                fTargetU = HBValueTransfer(fTargetU, MeterRound.Round_4To5)
                fTargetL = HBValueTransfer(fTargetL, MeterRound.Round_4To5)
            Case DB_MPType.HCT_Primary
                fTargetU = Single.Parse(dr_Now_UserProfile("TargetHCT_U").ToString())
                fTargetL = Single.Parse(dr_Now_UserProfile("TargetHCT_L").ToString())
            Case DB_MPType.HCT_Subordinate
            Case DB_MPType.BP_Sys
                fTargetU = Single.Parse(dr_Now_UserProfile("TargetSys_U").ToString())
                fTargetL = Single.Parse(dr_Now_UserProfile("TargetSys_L").ToString())
                fTargetU = BPValueTransfer(fTargetU, MeterRound.Round_4To5)
                fTargetL = BPValueTransfer(fTargetL, MeterRound.Round_4To5)
            Case DB_MPType.BP_Dia
                fTargetU = Single.Parse(dr_Now_UserProfile("TargetDia_U").ToString())
                fTargetL = Single.Parse(dr_Now_UserProfile("TargetDia_L").ToString())
                fTargetU = BPValueTransfer(fTargetU, MeterRound.Round_4To5)
                fTargetL = BPValueTransfer(fTargetL, MeterRound.Round_4To5)

            Case DB_MPType.BP_HR
                fTargetU = Single.Parse(dr_Now_UserProfile("TargetHR_U").ToString())
                fTargetL = Single.Parse(dr_Now_UserProfile("TargetHR_L").ToString())

            Case DB_MPType.IRT
                fTargetU = Single.Parse(dr_Now_UserProfile("TargetIRT_U").ToString())
                fTargetL = Single.Parse(dr_Now_UserProfile("TargetIRT_L").ToString())
                fTargetU = ThermoValueTransfer(fTargetU, MeterRound.Round_4To5)
                fTargetL = ThermoValueTransfer(fTargetL, MeterRound.Round_4To5)
        End Select
    End Sub

    ''' <summary>
    ''' Splits report rows into all, above, within and below the target range, and returns count,
    ''' average, maximum, minimum and standard-deviation text for each group. Only rows with
    ''' PMeasuredStatus 0 (normal in EnumPMeasuredStatus) are used. Each value first goes through
    ''' MP_Value, so it is in the display unit with the meter's rounding, and UT and LT must be
    ''' given in that unit.
    ''' </summary>
    Friend Shared Sub MPreportValue(ByVal ReportTable As DataTable, ByVal UT As Double, ByVal LT As Double, _
                                    <Out()> ByRef sCount_ALL As String, <Out()> ByRef sAVG_ALL As String, <Out()> ByRef sMax_ALL As String, <Out()> ByRef sMin_ALL As String, <Out()> ByRef sVSD_ALL As String, _
                                    <Out()> ByRef sCount_Above As String, <Out()> ByRef sAVG_Above As String, <Out()> ByRef sMax_Above As String, <Out()> ByRef sMin_Above As String, <Out()> ByRef sVSD_Above As String, _
                                    <Out()> ByRef sCount_Within As String, <Out()> ByRef sAVG_Within As String, <Out()> ByRef sMax_Within As String, <Out()> ByRef sMin_Within As String, <Out()> ByRef sVSD_Within As String, _
                                    <Out()> ByRef sCount_Below As String, <Out()> ByRef sAVG_Below As String, <Out()> ByRef sMax_Below As String, <Out()> ByRef sMin_Below As String, <Out()> ByRef sVSD_Below As String)

        Dim ALL_table As DataTable = New DataTable()
        ALL_table.Columns.Add("MR_Value", GetType(Single))
        Dim Above_table As DataTable = New DataTable()
        Above_table.Columns.Add("MR_Value", GetType(Single))
        Dim Within_table As DataTable = New DataTable()
        Within_table.Columns.Add("MR_Value", GetType(Single))
        Dim Below_table As DataTable = New DataTable()
        Below_table.Columns.Add("MR_Value", GetType(Single))
        Dim MR_ValueTmp As Single = 0
        Dim MR_UnitTmp As String = String.Empty
        Try

            '0:Aerobic  4 : During exercise
            For Each row As DataRow In ReportTable.Rows
                ' The row's meter, sub-parameter code and ParasType choose the conversion and
                ' rounding inside MP_Value.
                If Convert.ToInt16(row.Item("PMeasuredStatus")) = 0 Then
                    '20x只算一次，207才有其他單位
                    MP_Value(row.Item("MeterNo").ToString(), row.Item("PParasSubType").ToString(), row.Item("PValue1"), CType(Convert.ToInt16(row.Item("PParasType").ToString()), ParasType), MR_ValueTmp, MR_UnitTmp)
                    ' The Single goes through Decimal before Double. CDec keeps its decimal value,
                    ' so 5.6 compares as exactly 5.6 and a reading equal to the target counts as
                    ' within. Widening the Single straight to Double would give 5.5999999 and
                    ' place it below.
                    Dim MR_Value As Double = CDec(MR_ValueTmp)
                    Dim newrow As DataRow = ALL_table.NewRow()
                    newrow.Item("MR_Value") = MR_ValueTmp
                    ALL_table.Rows.Add(newrow)
                    ' Above means strictly over UT, within means LT ≤ value ≤ UT, and below means
                    ' strictly under LT. With LT ≤ UT, each value lands in exactly one group
                    ' besides ALL.
                    If MR_Value > CDec(UT) Then
                        Dim newrow2 As DataRow = Above_table.NewRow()
                        newrow2.Item("MR_Value") = MR_ValueTmp
                        Above_table.Rows.Add(newrow2)
                    End If
                    If MR_Value <= CDec(UT) AndAlso MR_Value >= CDec(LT) Then
                        Dim newrow3 As DataRow = Within_table.NewRow()
                        newrow3.Item("MR_Value") = MR_ValueTmp
                        Within_table.Rows.Add(newrow3)
                    End If
                    If MR_Value < CDec(LT) Then
                        Dim newrow4 As DataRow = Below_table.NewRow()
                        newrow4.Item("MR_Value") = MR_ValueTmp
                        Below_table.Rows.Add(newrow4)
                    End If
                End If
            Next
            ' 2. 計算總合, 總平均數, 最大的數, 最小的數, 標準偏差----------------------------------------------------------

            sCount_ALL = ALL_table.Rows.Count.ToString
            ' Compute over an empty table gives DBNull, whose text is empty, so an empty group
            ' reports "0.00". Otherwise commas are replaced with periods, so a comma culture's
            ' "5,6" is returned as "5.6".
            sAVG_ALL = ALL_table.Compute("AVG(MR_Value)", String.Empty).ToString
            If sAVG_ALL = String.Empty Then
                sAVG_ALL = "0.00"
            Else
                sAVG_ALL = sAVG_ALL.Replace(","c, "."c)
            End If
            sMax_ALL = ALL_table.Compute("Max(MR_Value)", String.Empty).ToString
            If sMax_ALL = String.Empty Then
                sMax_ALL = "0.00"
            Else
                sMax_ALL = sMax_ALL.Replace(","c, "."c)
            End If
            sMin_ALL = ALL_table.Compute("Min(MR_Value)", String.Empty).ToString
            If sMin_ALL = String.Empty Then
                sMin_ALL = "0.00"
            Else
                sMin_ALL = sMin_ALL.Replace(","c, "."c)
            End If
            sVSD_ALL = ALL_table.Compute("Stdev(MR_Value)", String.Empty).ToString
            If sVSD_ALL = String.Empty Then
                sVSD_ALL = "0.00"
            Else
                sVSD_ALL = sVSD_ALL.Replace(","c, "."c)
            End If


            ' 3. 計算超過上標總合, 超過上標總平均數, 超過上標最大的數, 超過上標最小的數, 超過上標標準偏差----------------------------------------------------------
            sCount_Above = Above_table.Rows.Count.ToString
            sAVG_Above = Above_table.Compute("AVG(MR_Value)", String.Empty).ToString
            If sAVG_Above = String.Empty Then
                sAVG_Above = "0.00"
            Else
                sAVG_Above = sAVG_Above.Replace(","c, "."c)
            End If
            sMax_Above = Above_table.Compute("Max(MR_Value)", String.Empty).ToString
            If sMax_Above = String.Empty Then
                sMax_Above = "0.00"
            Else
                sMax_Above = sMax_Above.Replace(","c, "."c)
            End If
            sMin_Above = Above_table.Compute("Min(MR_Value)", String.Empty).ToString
            If sMin_Above = String.Empty Then
                sMin_Above = "0.00"
            Else
                sMin_Above = sMin_Above.Replace(","c, "."c)
            End If
            sVSD_Above = Above_table.Compute("Stdev(MR_Value)", String.Empty).ToString
            If sVSD_Above = String.Empty Then
                sVSD_Above = "0.00"
            Else
                sVSD_Above = sVSD_Above.Replace(","c, "."c)
            End If

            ' 3. 計算正常內總合, 正常內平均數, 正常內最大的數, 正常內最小的數, 正常內標準偏差----------------------------------------------------------
            sCount_Within = Within_table.Rows.Count.ToString
            sAVG_Within = Within_table.Compute("AVG(MR_Value)", String.Empty).ToString
            If sAVG_Within = String.Empty Then
                sAVG_Within = "0.00"
            Else
                sAVG_Within = sAVG_Within.Replace(","c, "."c)
            End If
            sMax_Within = Within_table.Compute("Max(MR_Value)", String.Empty).ToString
            If sMax_Within = String.Empty Then
                sMax_Within = "0.00"
            Else
                sMax_Within = sMax_Within.Replace(","c, "."c)
            End If
            sMin_Within = Within_table.Compute("Min(MR_Value)", String.Empty).ToString
            If sMin_Within = String.Empty Then
                sMin_Within = "0.00"
            Else
                sMin_Within = sMin_Within.Replace(","c, "."c)
            End If
            sVSD_Within = Within_table.Compute("Stdev(MR_Value)", String.Empty).ToString
            If sVSD_Within = String.Empty Then
                sVSD_Within = "0.00"
            Else
                sVSD_Within = sVSD_Within.Replace(","c, "."c)
            End If

            ' 3. 計算低於下標總合, 低於下標總平均數, 低於下標最大的數, 低於下標最小的數, 低於下標標準偏差----------------------------------------------------------
            sCount_Below = Below_table.Rows.Count.ToString
            sAVG_Below = Below_table.Compute("AVG(MR_Value)", String.Empty).ToString
            If sAVG_Below = String.Empty Then
                sAVG_Below = "0.00"
            Else
                sAVG_Below = sAVG_Below.Replace(","c, "."c)
            End If
            sMax_Below = Below_table.Compute("Max(MR_Value)", String.Empty).ToString
            If sMax_Below = String.Empty Then
                sMax_Below = "0.00"
            Else
                sMax_Below = sMax_Below.Replace(","c, "."c)
            End If
            sMin_Below = Below_table.Compute("Min(MR_Value)", String.Empty).ToString
            If sMin_Below = String.Empty Then
                sMin_Below = "0.00"
            Else
                sMin_Below = sMin_Below.Replace(","c, "."c)
            End If
            sVSD_Below = Below_table.Compute("Stdev(MR_Value)", String.Empty).ToString
            If sVSD_Below = String.Empty Then
                sVSD_Below = "0.00"
            Else
                sVSD_Below = sVSD_Below.Replace(","c, "."c)
            End If
        Catch ex As System.Exception
            ' Any exception, such as a non-numeric value or code, shows its message and sets every
            ' output to an empty string rather than "0.00".
            System.Windows.Forms.MessageBox.Show(ex.Message)
            sCount_ALL = ""
            sCount_Above = ""
            sCount_Within = ""
            sCount_Below = ""
            sAVG_ALL = ""
            sAVG_Above = ""
            sAVG_Within = ""
            sAVG_Below = ""
            sMax_ALL = ""
            sMax_Above = ""
            sMax_Within = ""
            sMax_Below = ""
            sMin_ALL = ""
            sMin_Above = ""
            sMin_Within = ""
            sMin_Below = ""
            sVSD_ALL = ""
            sVSD_Above = ""
            sVSD_Within = ""
            sVSD_Below = ""
        End Try


    End Sub
    ''' <summary>
    ''' Gives N2 as a percentage of N1 with two decimals. VB's / divides as floating point, so 3 of
    ''' 8 gives "37.50". N1 = 0 gives zero instead of dividing. Both results use the current
    ''' culture's separator.
    ''' </summary>
    Friend Shared Function PercentValue(ByVal N1 As Integer, ByVal N2 As Integer) As String
        If (N1 <> 0) Then
            Return String.Format("{0:F2}", N2 / N1 * 100)
        End If

        Return String.Format("{0:F2}", 0)
    End Function
    ''' <summary>
    ''' Same grouping and statistics as MPreportValue, for one blood-pressure column chosen by PV.
    ''' Unlike the MP and temperature reports, every row is used whatever its PMeasuredStatus. PV 3
    ''' takes the stored value as is; other columns go through BPValueTransfer with the meter's
    ''' BPRound, so 120 becomes 16 in kPa.
    ''' </summary>
    Friend Shared Sub BPreportValue(ByVal PV As Integer, ByVal ReportTable As DataTable, ByVal UT As Double, ByVal LT As Double, _
                                <Out()> ByRef sCount_ALL As String, <Out()> ByRef sAVG_ALL As String, <Out()> ByRef sMax_ALL As String, <Out()> ByRef sMin_ALL As String, <Out()> ByRef sVSD_ALL As String, _
                                <Out()> ByRef sCount_Above As String, <Out()> ByRef sAVG_Above As String, <Out()> ByRef sMax_Above As String, <Out()> ByRef sMin_Above As String, <Out()> ByRef sVSD_Above As String, _
                                <Out()> ByRef sCount_Within As String, <Out()> ByRef sAVG_Within As String, <Out()> ByRef sMax_Within As String, <Out()> ByRef sMin_Within As String, <Out()> ByRef sVSD_Within As String, _
                                <Out()> ByRef sCount_Below As String, <Out()> ByRef sAVG_Below As String, <Out()> ByRef sMax_Below As String, <Out()> ByRef sMin_Below As String, <Out()> ByRef sVSD_Below As String)

        Dim ALL_table As DataTable = New DataTable()
        ALL_table.Columns.Add("MR_Value", GetType(Single))
        Dim Above_table As DataTable = New DataTable()
        Above_table.Columns.Add("MR_Value", GetType(Single))
        Dim Within_table As DataTable = New DataTable()
        Within_table.Columns.Add("MR_Value", GetType(Single))
        Dim Below_table As DataTable = New DataTable()
        Below_table.Columns.Add("MR_Value", GetType(Single))
        Dim MR_ValueTmp As Single = 0
        Dim MR_UnitTmp As String = String.Empty
        ' The column read is "PValue" followed by PV, for example "PValue2" for PV 2.
        Dim sDBName = "PValue" & PV
        Try
            '0:Aerobic  4 : During exercise
            For Each row As DataRow In ReportTable.Rows
                If Not PV = 3 Then
                    ' The meter's rounding code decides how the kPa conversion rounds; in mmHg the
                    ' value passes through unchanged.
                    MR_ValueTmp = BPValueTransfer(Convert.ToSingle(row.Item(sDBName)), getMeterRound(row.Item("MeterNo").ToString(), CType(Convert.ToInt16(row.Item("PParasType").ToString()), ParasType)))
                Else
                    MR_ValueTmp = Convert.ToSingle(row.Item(sDBName))
                End If


                Dim MR_Value As Double = CDec(MR_ValueTmp)
                Dim newrow As DataRow = ALL_table.NewRow()
                newrow.Item("MR_Value") = MR_ValueTmp
                ALL_table.Rows.Add(newrow)

                If MR_Value > CDec(UT) Then
                    Dim newrow2 As DataRow = Above_table.NewRow()
                    newrow2.Item("MR_Value") = MR_ValueTmp
                    Above_table.Rows.Add(newrow2)
                End If
                If MR_Value <= CDec(UT) AndAlso MR_Value >= CDec(LT) Then
                    Dim newrow3 As DataRow = Within_table.NewRow()
                    newrow3.Item("MR_Value") = MR_ValueTmp
                    Within_table.Rows.Add(newrow3)
                End If
                If MR_Value < CDec(LT) Then
                    Dim newrow4 As DataRow = Below_table.NewRow()
                    newrow4.Item("MR_Value") = MR_ValueTmp
                    Below_table.Rows.Add(newrow4)
                End If
            Next
            ' 2. 計算總合, 總平均數, 最大的數, 最小的數, 標準偏差----------------------------------------------------------

            sCount_ALL = ALL_table.Rows.Count.ToString
            sAVG_ALL = ALL_table.Compute("AVG(MR_Value)", String.Empty).ToString
            If sAVG_ALL = String.Empty Then
                sAVG_ALL = "0.00"
            Else
                sAVG_ALL = sAVG_ALL.Replace(","c, "."c)
            End If
            sMax_ALL = ALL_table.Compute("Max(MR_Value)", String.Empty).ToString
            If sMax_ALL = String.Empty Then
                sMax_ALL = "0.00"
            Else
                sMax_ALL = sMax_ALL.Replace(","c, "."c)
            End If
            sMin_ALL = ALL_table.Compute("Min(MR_Value)", String.Empty).ToString
            If sMin_ALL = String.Empty Then
                sMin_ALL = "0.00"
            Else
                sMin_ALL = sMin_ALL.Replace(","c, "."c)
            End If
            sVSD_ALL = ALL_table.Compute("Stdev(MR_Value)", String.Empty).ToString
            If sVSD_ALL = String.Empty Then
                sVSD_ALL = "0.00"
            Else
                sVSD_ALL = sVSD_ALL.Replace(","c, "."c)
            End If


            ' 3. 計算超過上標總合, 超過上標總平均數, 超過上標最大的數, 超過上標最小的數, 超過上標標準偏差----------------------------------------------------------
            sCount_Above = Above_table.Rows.Count.ToString
            sAVG_Above = Above_table.Compute("AVG(MR_Value)", String.Empty).ToString
            If sAVG_Above = String.Empty Then
                sAVG_Above = "0.00"
            Else
                sAVG_Above = sAVG_Above.Replace(","c, "."c)
            End If
            sMax_Above = Above_table.Compute("Max(MR_Value)", String.Empty).ToString
            If sMax_Above = String.Empty Then
                sMax_Above = "0.00"
            Else
                sMax_Above = sMax_Above.Replace(","c, "."c)
            End If
            sMin_Above = Above_table.Compute("Min(MR_Value)", String.Empty).ToString
            If sMin_Above = String.Empty Then
                sMin_Above = "0.00"
            Else
                sMin_Above = sMin_Above.Replace(","c, "."c)
            End If
            sVSD_Above = Above_table.Compute("Stdev(MR_Value)", String.Empty).ToString
            If sVSD_Above = String.Empty Then
                sVSD_Above = "0.00"
            Else
                sVSD_Above = sVSD_Above.Replace(","c, "."c)
            End If

            ' 3. 計算正常內總合, 正常內平均數, 正常內最大的數, 正常內最小的數, 正常內標準偏差----------------------------------------------------------
            sCount_Within = Within_table.Rows.Count.ToString
            sAVG_Within = Within_table.Compute("AVG(MR_Value)", String.Empty).ToString
            If sAVG_Within = String.Empty Then
                sAVG_Within = "0.00"
            Else
                sAVG_Within = sAVG_Within.Replace(","c, "."c)
            End If
            sMax_Within = Within_table.Compute("Max(MR_Value)", String.Empty).ToString
            If sMax_Within = String.Empty Then
                sMax_Within = "0.00"
            Else
                sMax_Within = sMax_Within.Replace(","c, "."c)
            End If
            sMin_Within = Within_table.Compute("Min(MR_Value)", String.Empty).ToString
            If sMin_Within = String.Empty Then
                sMin_Within = "0.00"
            Else
                sMin_Within = sMin_Within.Replace(","c, "."c)
            End If
            sVSD_Within = Within_table.Compute("Stdev(MR_Value)", String.Empty).ToString
            If sVSD_Within = String.Empty Then
                sVSD_Within = "0.00"
            Else
                sVSD_Within = sVSD_Within.Replace(","c, "."c)
            End If

            ' 3. 計算低於下標總合, 低於下標總平均數, 低於下標最大的數, 低於下標最小的數, 低於下標標準偏差----------------------------------------------------------
            sCount_Below = Below_table.Rows.Count.ToString
            sAVG_Below = Below_table.Compute("AVG(MR_Value)", String.Empty).ToString
            If sAVG_Below = String.Empty Then
                sAVG_Below = "0.00"
            Else
                sAVG_Below = sAVG_Below.Replace(","c, "."c)
            End If
            sMax_Below = Below_table.Compute("Max(MR_Value)", String.Empty).ToString
            If sMax_Below = String.Empty Then
                sMax_Below = "0.00"
            Else
                sMax_Below = sMax_Below.Replace(","c, "."c)
            End If
            sMin_Below = Below_table.Compute("Min(MR_Value)", String.Empty).ToString
            If sMin_Below = String.Empty Then
                sMin_Below = "0.00"
            Else
                sMin_Below = sMin_Below.Replace(","c, "."c)
            End If
            sVSD_Below = Below_table.Compute("Stdev(MR_Value)", String.Empty).ToString
            If sVSD_Below = String.Empty Then
                sVSD_Below = "0.00"
            Else
                sVSD_Below = sVSD_Below.Replace(","c, "."c)
            End If
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
            sCount_ALL = ""
            sCount_Above = ""
            sCount_Within = ""
            sCount_Below = ""
            sAVG_ALL = ""
            sAVG_Above = ""
            sAVG_Within = ""
            sAVG_Below = ""
            sMax_ALL = ""
            sMax_Above = ""
            sMax_Within = ""
            sMax_Below = ""
            sMin_ALL = ""
            sMin_Above = ""
            sMin_Within = ""
            sMin_Below = ""
            sVSD_ALL = ""
            sVSD_Above = ""
            sVSD_Within = ""
            sVSD_Below = ""
        End Try

    End Sub

    ''' <summary>
    ''' Temperature version of the report: it keeps rows with PMeasuredStatus 0 and groups them
    ''' against UT and LT in the display unit.
    ''' </summary>
    Friend Shared Sub IRTreportValue(ByVal ReportTable As DataTable, ByVal UT As Double, ByVal LT As Double,
                                 <Out()> ByRef sCount_ALL As String, <Out()> ByRef sAVG_ALL As String, <Out()> ByRef sMax_ALL As String, <Out()> ByRef sMin_ALL As String, <Out()> ByRef sVSD_ALL As String,
                                 <Out()> ByRef sCount_Above As String, <Out()> ByRef sAVG_Above As String, <Out()> ByRef sMax_Above As String, <Out()> ByRef sMin_Above As String, <Out()> ByRef sVSD_Above As String,
                                 <Out()> ByRef sCount_Within As String, <Out()> ByRef sAVG_Within As String, <Out()> ByRef sMax_Within As String, <Out()> ByRef sMin_Within As String, <Out()> ByRef sVSD_Within As String,
                                 <Out()> ByRef sCount_Below As String, <Out()> ByRef sAVG_Below As String, <Out()> ByRef sMax_Below As String, <Out()> ByRef sMin_Below As String, <Out()> ByRef sVSD_Below As String)

        Dim ALL_table As DataTable = New DataTable()
        ALL_table.Columns.Add("MR_Value", GetType(Single))
        Dim Above_table As DataTable = New DataTable()
        Above_table.Columns.Add("MR_Value", GetType(Single))
        Dim Within_table As DataTable = New DataTable()
        Within_table.Columns.Add("MR_Value", GetType(Single))
        Dim Below_table As DataTable = New DataTable()
        Below_table.Columns.Add("MR_Value", GetType(Single))
        Dim MR_ValueTmp As Single = 0
        Dim MR_UnitTmp As String = String.Empty
        Try

            '0:Aerobic  4 : During exercise
            For Each row As DataRow In ReportTable.Rows
                If Convert.ToInt16(row.Item("PMeasuredStatus")) = 0 Then

                    ' PValue1 goes through ThermoValueTransfer with the meter's IrtRound code, so
                    ' a stored 365 becomes 36.5 in °C, or 97.7 in °F, before grouping.
                    MR_ValueTmp = ThermoValueTransfer(Convert.ToSingle(row.Item("PValue1")), getMeterRound(row.Item("MeterNo").ToString(), CType(Convert.ToInt16(row.Item("PParasType").ToString()), ParasType)))
                    Dim MR_Value As Double = CDec(MR_ValueTmp)
                    Dim newrow As DataRow = ALL_table.NewRow()
                    newrow.Item("MR_Value") = MR_ValueTmp
                    ALL_table.Rows.Add(newrow)

                    If MR_Value > CDec(UT) Then
                        Dim newrow2 As DataRow = Above_table.NewRow()
                        newrow2.Item("MR_Value") = MR_ValueTmp
                        Above_table.Rows.Add(newrow2)
                    End If
                    If MR_Value <= CDec(UT) AndAlso MR_Value >= CDec(LT) Then
                        Dim newrow3 As DataRow = Within_table.NewRow()
                        newrow3.Item("MR_Value") = MR_ValueTmp
                        Within_table.Rows.Add(newrow3)
                    End If
                    If MR_Value < CDec(LT) Then
                        Dim newrow4 As DataRow = Below_table.NewRow()
                        newrow4.Item("MR_Value") = MR_ValueTmp
                        Below_table.Rows.Add(newrow4)
                    End If

                End If
            Next
            ' 2. 計算總合, 總平均數, 最大的數, 最小的數, 標準偏差----------------------------------------------------------

            sCount_ALL = ALL_table.Rows.Count.ToString
            sAVG_ALL = ALL_table.Compute("AVG(MR_Value)", String.Empty).ToString
            If sAVG_ALL = String.Empty Then
                sAVG_ALL = "0.00"
            Else
                sAVG_ALL = sAVG_ALL.Replace(","c, "."c)
            End If
            sMax_ALL = ALL_table.Compute("Max(MR_Value)", String.Empty).ToString
            If sMax_ALL = String.Empty Then
                sMax_ALL = "0.00"
            Else
                sMax_ALL = sMax_ALL.Replace(","c, "."c)
            End If
            sMin_ALL = ALL_table.Compute("Min(MR_Value)", String.Empty).ToString
            If sMin_ALL = String.Empty Then
                sMin_ALL = "0.00"
            Else
                sMin_ALL = sMin_ALL.Replace(","c, "."c)
            End If
            sVSD_ALL = ALL_table.Compute("Stdev(MR_Value)", String.Empty).ToString
            If sVSD_ALL = String.Empty Then
                sVSD_ALL = "0.00"
            Else
                sVSD_ALL = sVSD_ALL.Replace(","c, "."c)
            End If


            ' 3. 計算超過上標總合, 超過上標總平均數, 超過上標最大的數, 超過上標最小的數, 超過上標標準偏差----------------------------------------------------------
            sCount_Above = Above_table.Rows.Count.ToString
            sAVG_Above = Above_table.Compute("AVG(MR_Value)", String.Empty).ToString
            If sAVG_Above = String.Empty Then
                sAVG_Above = "0.00"
            Else
                sAVG_Above = sAVG_Above.Replace(","c, "."c)
            End If
            sMax_Above = Above_table.Compute("Max(MR_Value)", String.Empty).ToString
            If sMax_Above = String.Empty Then
                sMax_Above = "0.00"
            Else
                sMax_Above = sMax_Above.Replace(","c, "."c)
            End If
            sMin_Above = Above_table.Compute("Min(MR_Value)", String.Empty).ToString
            If sMin_Above = String.Empty Then
                sMin_Above = "0.00"
            Else
                sMin_Above = sMin_Above.Replace(","c, "."c)
            End If
            sVSD_Above = Above_table.Compute("Stdev(MR_Value)", String.Empty).ToString
            If sVSD_Above = String.Empty Then
                sVSD_Above = "0.00"
            Else
                sVSD_Above = sVSD_Above.Replace(","c, "."c)
            End If

            ' 3. 計算正常內總合, 正常內平均數, 正常內最大的數, 正常內最小的數, 正常內標準偏差----------------------------------------------------------
            sCount_Within = Within_table.Rows.Count.ToString
            sAVG_Within = Within_table.Compute("AVG(MR_Value)", String.Empty).ToString
            If sAVG_Within = String.Empty Then
                sAVG_Within = "0.00"
            Else
                sAVG_Within = sAVG_Within.Replace(","c, "."c)
            End If
            sMax_Within = Within_table.Compute("Max(MR_Value)", String.Empty).ToString
            If sMax_Within = String.Empty Then
                sMax_Within = "0.00"
            Else
                sMax_Within = sMax_Within.Replace(","c, "."c)
            End If
            sMin_Within = Within_table.Compute("Min(MR_Value)", String.Empty).ToString
            If sMin_Within = String.Empty Then
                sMin_Within = "0.00"
            Else
                sMin_Within = sMin_Within.Replace(","c, "."c)
            End If
            sVSD_Within = Within_table.Compute("Stdev(MR_Value)", String.Empty).ToString
            If sVSD_Within = String.Empty Then
                sVSD_Within = "0.00"
            Else
                sVSD_Within = sVSD_Within.Replace(","c, "."c)
            End If

            ' 3. 計算低於下標總合, 低於下標總平均數, 低於下標最大的數, 低於下標最小的數, 低於下標標準偏差----------------------------------------------------------
            sCount_Below = Below_table.Rows.Count.ToString
            sAVG_Below = Below_table.Compute("AVG(MR_Value)", String.Empty).ToString
            If sAVG_Below = String.Empty Then
                sAVG_Below = "0.00"
            Else
                sAVG_Below = sAVG_Below.Replace(","c, "."c)
            End If
            sMax_Below = Below_table.Compute("Max(MR_Value)", String.Empty).ToString
            If sMax_Below = String.Empty Then
                sMax_Below = "0.00"
            Else
                sMax_Below = sMax_Below.Replace(","c, "."c)
            End If
            sMin_Below = Below_table.Compute("Min(MR_Value)", String.Empty).ToString
            If sMin_Below = String.Empty Then
                sMin_Below = "0.00"
            Else
                sMin_Below = sMin_Below.Replace(","c, "."c)
            End If
            sVSD_Below = Below_table.Compute("Stdev(MR_Value)", String.Empty).ToString
            If sVSD_Below = String.Empty Then
                sVSD_Below = "0.00"
            Else
                sVSD_Below = sVSD_Below.Replace(","c, "."c)
            End If
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
            sCount_ALL = ""
            sCount_Above = ""
            sCount_Within = ""
            sCount_Below = ""
            sAVG_ALL = ""
            sAVG_Above = ""
            sAVG_Within = ""
            sAVG_Below = ""
            sMax_ALL = ""
            sMax_Above = ""
            sMax_Within = ""
            sMax_Below = ""
            sMin_ALL = ""
            sMin_Above = ""
            sMin_Within = ""
            sMin_Below = ""
            sVSD_ALL = ""
            sVSD_Above = ""
            sVSD_Within = ""
            sVSD_Below = ""
        End Try
    End Sub

    ''' <summary>
    ''' True when t1 is not later than t2, so equal times count as a valid range.
    ''' </summary>
    Friend Shared Function checkTimeRange(ByVal t1 As Date, ByVal t2 As Date) As Boolean
        If (DateTime.Compare(t1, t2) > 0) Then
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Returns True when the text holds only digits and the language's decimal separator (comma or
    ''' period, chosen as in IsNumeric), and sets the ByRef flag to whether no separator appears. In
    ''' a period language, "12" gives True with integer True, and "12.5" gives True with integer
    ''' False. There is no parse, so "1.2.3" also returns True. On False the flag is left untouched.
    ''' </summary>
    Friend Shared Function IsInteger(ByVal InputString As String, ByRef [integer] As Boolean) As Boolean
        Dim result As Boolean = False
        Dim sIgnore As String = String.Empty
        Dim sPoint As String = String.Empty
        Try
            If My.Settings.SLang = MeterLingua_Language.portugues OrElse My.Settings.SLang = MeterLingua_Language.Espanol OrElse My.Settings.SLang = MeterLingua_Language.Magyar OrElse _
             My.Settings.SLang = MeterLingua_Language.Deutsch OrElse My.Settings.SLang = MeterLingua_Language.Francais OrElse My.Settings.SLang = MeterLingua_Language.Slovensk OrElse _
             My.Settings.SLang = MeterLingua_Language.Italiano OrElse My.Settings.SLang = MeterLingua_Language.Polski OrElse My.Settings.SLang = MeterLingua_Language.Nederl OrElse _
             My.Settings.SLang = MeterLingua_Language.Hebrew OrElse My.Settings.SLang = MeterLingua_Language.Romanian OrElse My.Settings.SLang = MeterLingua_Language.Croatian OrElse _
             My.Settings.SLang = MeterLingua_Language.Czech OrElse My.Settings.SLang = MeterLingua_Language.Latvian OrElse My.Settings.SLang = MeterLingua_Language.Lithuanian OrElse _
              My.Settings.SLang = MeterLingua_Language.Estonian Then
                sIgnore = "[^0-9,]"
                sPoint = "[,]"
            Else
                sIgnore = "[^0-9.]"
                sPoint = "[.]"
            End If

            If Not InputString = String.Empty AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(InputString, sIgnore) Then

                If (Not System.Text.RegularExpressions.Regex.IsMatch(InputString, sPoint)) Then
                    [integer] = True
                Else
                    [integer] = False

                End If
                result = True
            End If
            Return result
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Parses "year/month/day" (numbers in that order) into that day at 01:01:01. A string without
    ''' exactly three parts returns DateTime.Now; non-numeric parts or an impossible date throw.
    ''' </summary>
    Public Shared Function string2DateTime_Date(ByVal [Date] As String) As Date
        Dim sarr1() As String = [Date].Split("/"c)
        If Not sarr1.Length = 3 Then
            Return DateTime.Now
        End If
        Return New DateTime(Convert.ToInt32(sarr1(0)), Convert.ToInt32(sarr1(1)), Convert.ToInt32(sarr1(2)), 1, 1, 1)
    End Function
    ''' <summary>
    ''' Writes the year unpadded and the month and day padded to two digits, joined with "/", the
    ''' order string2DateTime_Date and DateFormat read.
    ''' </summary>
    Public Shared Function DateTime2String_Date(ByVal dateTime As Date) As String
        Return dateTime.Year.ToString & "/" & dateTime.Month.ToString("00") & "/" & dateTime.Day.ToString("00")
    End Function
    ''' <summary>
    ''' Hour in 24-hour form and minute, each padded to two digits, so 7:05 PM gives "19:05".
    ''' </summary>
    Public Shared Function DateTime2String_Time(ByVal dt As Date) As String
        Return dt.Hour.ToString("00") & ":" & dt.Minute.ToString("00")
    End Function

    'YYYY/MM/DD
    Public Shared Function DateFormat(ByVal [Date] As String, ByVal sDateFormat As String) As String
        ' Rewrites a "year/month/day" string into a pattern such as "dd/mm/yyyy". The pattern is
        ' lower-cased first, so "MM" and "mm" both mean month, and the tokens are filled in the
        ' order yyyy, mm, dd. A wrong part count gives an empty string. A non-numeric part is
        ' caught, and whatever sDate holds at that point, possibly a partly filled pattern, is
        ' returned.
        Dim sDate As String = String.Empty
        Try
            Dim sarr1() As String = [Date].Split("/"c)
            If Not sarr1.Length = 3 Then
                Return sDate
            End If

            sDate = sDateFormat.ToLower
            sDate = sDate.Replace("yyyy", Convert.ToInt32(sarr1(0)).ToString("0000"))
            sDate = sDate.Replace("mm", Convert.ToInt32(sarr1(1)).ToString("00"))
            sDate = sDate.Replace("dd", Convert.ToInt32(sarr1(2)).ToString("00"))

            Return sDate
        Catch
            Return sDate
        End Try
    End Function

    'HH:MM
    Public Shared Function TimeFormat(ByVal Time As String, ByVal sTimeFormat As String) As String
        ' Same approach for "hour:minute". Lower-casing makes "HH" and "hh" equal, and then hh and
        ' mm are filled, so "9:5" with "hh:mm" gives "09:05". The rest of the pattern is kept, but
        ' lower-cased.
        Dim sTime As String = String.Empty
        Try
            Dim sarr1() As String = Time.Split(":"c)
            If Not sarr1.Length = 2 Then
                Return sTime
            End If

            sTime = sTimeFormat.ToLower
            sTime = sTime.Replace("hh", Convert.ToInt32(sarr1(0)).ToString("00"))
            sTime = sTime.Replace("mm", Convert.ToInt32(sarr1(1)).ToString("00"))
            Return sTime
        Catch
            Return sTime
        End Try
    End Function

    ''' <summary>
    ''' Lists the PC's COM port numbers minus port 1 and the port ConnectionParamUtil reports for
    ''' its Bluetooth adapter. A failed detection is ignored and leaves strPort empty, so then only
    ''' port 1 is removed. Ports 1, 3 and 5 with the adapter on COM5 give ["3"].
    ''' </summary>
    Public Shared Function getBluetooth_COM_Port_List() As List(Of String)
        Dim COM_Port_List As New List(Of String)
        Dim strPort As String = String.Empty
        Dim baudRate As BaudRateType = 0

        Try
            ConnectionParamUtil.DetectStollmannBTParam(strPort, baudRate)
        Catch

        End Try


        ' Keeps only the digits of the detected port name ("COM5" becomes "5") so it can be
        ' compared with the numeric entries.
        strPort = System.Text.RegularExpressions.Regex.Replace(strPort, "[^0-9]", "")
        COM_Port_List = getPC_All_COM_Port_List()

        Dim i As Integer = 0
        While i < COM_Port_List.Count
            If COM_Port_List(i) = "1" OrElse COM_Port_List(i) = strPort Then
                COM_Port_List.RemoveAt(i)
                ' After a removal, i = -1 and the following i += 1 restart the scan at index 0, so
                ' no item that shifted into the freed index is skipped.
                i = -1

            End If
            i += 1
        End While
        Return COM_Port_List

    End Function

    ''' <summary>
    ''' Returns the system's serial port numbers as text, de-duplicated and sorted numerically:
    ''' COM10, COM3 and COM3 give ["3", "10"], where a text sort would put "10" first.
    ''' </summary>
    Public Shared Function getPC_All_COM_Port_List() As List(Of String)
        Dim COM_Port_List As New List(Of String)
        Dim COM_Port_Ary_Int As New List(Of Int32)
        Dim Ports_Ary_String() As String = System.IO.Ports.SerialPort.GetPortNames

        'String Ary to int Ary
        For i = 0 To Ports_Ary_String.Length - 1
            ' A port name with no digits becomes empty text, and Convert.ToInt32 then throws;
            ' nothing here catches it.
            COM_Port_Ary_Int.Add(Convert.ToInt32(System.Text.RegularExpressions.Regex.Replace(Ports_Ary_String(i), "[^0-9]", "")))
        Next

        'del repeat data
        For x = 0 To COM_Port_Ary_Int.Count - 1
            ' The inner loop walks backward from the end so that RemoveAt does not shift entries
            ' still to be compared. Once x passes the shrunken end, the inner loop simply does not
            ' run.
            For y = COM_Port_Ary_Int.Count - 1 To x + 1 Step -1
                If COM_Port_Ary_Int(x) = COM_Port_Ary_Int(y) Then
                    COM_Port_Ary_Int.RemoveAt(y)
                End If
            Next
        Next

        'Int Ary to String List
        COM_Port_Ary_Int.Sort()
        For x = 0 To COM_Port_Ary_Int.Count - 1
            COM_Port_List.Add(COM_Port_Ary_Int(x).ToString())
        Next

        Return COM_Port_List
    End Function

    ''' <summary>
    ''' Lists COM ports of devices whose Plug and Play caption contains one of three fixed keywords
    ''' together with "(COM", using one WMI query per keyword with LIKE wildcards. Each caption is
    ''' cut from "(COM" and its parentheses dropped, so "USB Serial Port (COM4)" gives "COM4";
    ''' unlike the other lists, these keep the COM prefix. A device matching two keywords appears
    ''' twice.
    ''' </summary>
    Public Shared Function getTeldalor_COM_Port_List() As List(Of String)
        Dim COM_Port_List As New List(Of String)
        Dim sCaptionKeywords() As String = {"Prolific", "Silicon", "TeldaLor"}


        'SELECT * FROM Win32_SerialPort ->不支援虛擬COM Port
        ' Without WMI (Mono) the query throws, and the list stays empty.
        Try
            For i = 0 To sCaptionKeywords.Length - 1
                Dim _moSearcher As System.Management.ManagementObjectSearcher = New System.Management.ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_PnPEntity  WHERE Caption LIKE '%" & sCaptionKeywords(i).Trim & "%'    AND Caption LIKE '%(COM%'")
                Dim _moResults As System.Management.ManagementObjectCollection = _moSearcher.Get()
                If _moResults.Count >= 1 Then
                    For Each _mo As System.Management.ManagementObject In _moResults
                        Dim sName As String = _mo("Caption").ToString.Trim
                        Dim idx As Int32 = sName.IndexOf("(COM")
                        COM_Port_List.Add(sName.Substring(idx).Replace("(", "").Replace(")", ""))
                    Next
                End If
                ' Each searcher and its results are disposed of before the next keyword. If a
                ' query throws, the Catch skips the remaining keywords and the ports found so far
                ' are returned.
                _moResults.Dispose()
                _moSearcher.Dispose()

            Next
        Catch

        End Try

        Return COM_Port_List

    End Function

    ''' <summary>
    ''' Picks the chart line and average colors for a slot. General, AC and PC use the chart's
    ''' default palette entries 1 to 3, Exercise and bedtime have fixed colors, and any other slot,
    ''' QC or All included, gets the general colors.
    ''' </summary>
    Private Shared Sub MS_Color(ByVal iSlot As Integer, ByRef Color_Line As Color, ByRef Color_Avg As Color)
        Select Case CType(iSlot, MeterSlotType)
            Case MeterSlotType.Gen
                Color_Line = PCLinkMSChart.default_COLOR.COLOR_Line1
                Color_Avg = PCLinkMSChart.default_COLOR.COLOR_Avg1
            Case MeterSlotType.AC
                Color_Line = PCLinkMSChart.default_COLOR.COLOR_Line2
                Color_Avg = PCLinkMSChart.default_COLOR.COLOR_Avg2
            Case MeterSlotType.PC
                Color_Line = PCLinkMSChart.default_COLOR.COLOR_Line3
                Color_Avg = PCLinkMSChart.default_COLOR.COLOR_Avg3
            Case MeterSlotType.Exercise
                Color_Line = Color.FromArgb(163, 191, 2)
                Color_Avg = Color.FromArgb(186, 219, 2)
            Case MeterSlotType.BedTime
                Color_Line = Color.Tan
                Color_Avg = Color.Moccasin
            Case Else
                Color_Line = PCLinkMSChart.default_COLOR.COLOR_Line1
                Color_Avg = PCLinkMSChart.default_COLOR.COLOR_Avg1
        End Select
    End Sub

    ''' <summary>
    ''' Builds chart series descriptions from the slot combo box. For All (99) it makes one series
    ''' per item except the last, each labelled by the item's Display column and keyed by its value
    ''' column; otherwise it makes one series for the selected item. Items must be DataRowView rows
    ''' with those columns, or DirectCast throws.
    ''' </summary>
    Friend Shared Function getSeries_infomation_Linear(ByVal iSlotisAll As Integer, ByVal comboBox As ComboBox) As List(Of PCLinkMSChart.Series_infomation_Linear)
        Dim seriesList As New List(Of PCLinkMSChart.Series_infomation_Linear)
        If iSlotisAll = MeterSlotType.All Then
            For k As Integer = 0 To comboBox.Items.Count - 2
                Dim info As New PCLinkMSChart.Series_infomation_Linear(DirectCast(comboBox.Items(k), DataRowView)("Display").ToString())
                Dim colorLine As Color = Color.Black
                Dim colorAvg As Color = Color.Black
                MS_Color(Integer.Parse(DirectCast(comboBox.Items(k), DataRowView)("value").ToString()), colorLine, colorAvg)
                info.Color_Line = colorLine
                info.Color_Avg = colorAvg
                info.PSlot = Short.Parse(DirectCast(comboBox.Items(k), DataRowView)("value").ToString())
                info.MarkStyle = getMSChart_MarkStyle(CType(info.PSlot, MeterSlotType))
                seriesList.Add(info)
            Next
        Else
            Dim info As New PCLinkMSChart.Series_infomation_Linear(DirectCast(comboBox.SelectedItem, DataRowView)("Display").ToString())
            Dim colorLine As Color = Color.Black
            Dim colorAvg As Color = Color.Black
            MS_Color(Integer.Parse(DirectCast(comboBox.SelectedItem, DataRowView)("value").ToString()), colorLine, colorAvg)
            info.Color_Line = colorLine
            info.Color_Avg = colorAvg
            info.PSlot = Short.Parse(DirectCast(comboBox.SelectedItem, DataRowView)("value").ToString())
            info.MarkStyle = getMSChart_MarkStyle(CType(info.PSlot, MeterSlotType))
            seriesList.Add(info)
        End If
        Return seriesList
    End Function

    ''' <summary>
    ''' Markers by slot: general triangle, AC square, PC diamond, Exercise five-point star. Bedtime,
    ''' QC and All get none.
    ''' </summary>
    Private Shared Function getMSChart_MarkStyle(ByVal meterSlotType As MeterSlotType) As PCLinkMSChart.MSchart_MarkerStyle
        Dim markStyle As PCLinkMSChart.MSchart_MarkerStyle = PCLinkMSChart.MSchart_MarkerStyle.None
        Select Case meterSlotType
            Case MeterSlotType.Gen
                markStyle = PCLinkMSChart.MSchart_MarkerStyle.Triangle
            Case MeterSlotType.AC
                markStyle = PCLinkMSChart.MSchart_MarkerStyle.Square
            Case MeterSlotType.PC
                markStyle = PCLinkMSChart.MSchart_MarkerStyle.Diamond
            Case MeterSlotType.Exercise
                markStyle = PCLinkMSChart.MSchart_MarkerStyle.Star5
            Case Else
                markStyle = PCLinkMSChart.MSchart_MarkerStyle.None
        End Select
        Return markStyle
    End Function

    ''' <summary>
    ''' Same construction as getSeries_infomation_Linear, producing time-of-day series.
    ''' </summary>
    Friend Shared Function getSeries_infomation_Time(ByVal iSlotisAll As Integer, ByVal comboBox As ComboBox) As List(Of PCLinkMSChart.Series_infomation_Time)
        Dim seriesList As New List(Of PCLinkMSChart.Series_infomation_Time)
        If iSlotisAll = MeterSlotType.All Then
            For k As Integer = 0 To comboBox.Items.Count - 2
                Dim info As New PCLinkMSChart.Series_infomation_Time(DirectCast(comboBox.Items(k), DataRowView)("Display").ToString())
                Dim colorLine As Color = Color.Black
                Dim colorAvg As Color = Color.Black
                MS_Color(Integer.Parse(DirectCast(comboBox.Items(k), DataRowView)("value").ToString()), colorLine, colorAvg)
                info.Color_Line = colorLine
                info.Color_Avg = colorAvg
                info.PSlot = Short.Parse(DirectCast(comboBox.Items(k), DataRowView)("value").ToString())
                info.MarkStyle = getMSChart_MarkStyle(CType(info.PSlot, MeterSlotType))
                seriesList.Add(info)
            Next
        Else
            Dim info As New PCLinkMSChart.Series_infomation_Time(DirectCast(comboBox.SelectedItem, DataRowView)("Display").ToString())
            Dim colorLine As Color = Color.Black
            Dim colorAvg As Color = Color.Black
            MS_Color(Integer.Parse(DirectCast(comboBox.SelectedItem, DataRowView)("value").ToString()), colorLine, colorAvg)
            info.Color_Line = colorLine
            info.Color_Avg = colorAvg
            info.PSlot = Short.Parse(DirectCast(comboBox.SelectedItem, DataRowView)("value").ToString())
            info.MarkStyle = getMSChart_MarkStyle(CType(info.PSlot, MeterSlotType))
            seriesList.Add(info)
        End If
        Return seriesList
    End Function

    ''' <summary>
    ''' Same construction as getSeries_infomation_Linear, producing weekday series.
    ''' </summary>
    Friend Shared Function getSeries_infomation_Week(ByVal iSlotisAll As Integer, ByVal comboBox As ComboBox) As List(Of PCLinkMSChart.Series_infomation_Week)
        Dim seriesList As New List(Of PCLinkMSChart.Series_infomation_Week)
        If iSlotisAll = MeterSlotType.All Then
            For k As Integer = 0 To comboBox.Items.Count - 2
                Dim info As New PCLinkMSChart.Series_infomation_Week(DirectCast(comboBox.Items(k), DataRowView)("Display").ToString())
                Dim colorLine As Color = Color.Black
                Dim colorAvg As Color = Color.Black
                MS_Color(Integer.Parse(DirectCast(comboBox.Items(k), DataRowView)("value").ToString()), colorLine, colorAvg)
                info.Color_Line = colorLine
                info.Color_Avg = colorAvg
                info.PSlot = Short.Parse(DirectCast(comboBox.Items(k), DataRowView)("value").ToString())
                info.MarkStyle = getMSChart_MarkStyle(CType(info.PSlot, MeterSlotType))
                seriesList.Add(info)
            Next
        Else
            Dim info As New PCLinkMSChart.Series_infomation_Week(DirectCast(comboBox.SelectedItem, DataRowView)("Display").ToString())
            Dim colorLine As Color = Color.Black
            Dim colorAvg As Color = Color.Black
            MS_Color(Integer.Parse(DirectCast(comboBox.SelectedItem, DataRowView)("value").ToString()), colorLine, colorAvg)
            info.Color_Line = colorLine
            info.Color_Avg = colorAvg
            info.PSlot = Short.Parse(DirectCast(comboBox.SelectedItem, DataRowView)("value").ToString())
            info.MarkStyle = getMSChart_MarkStyle(CType(info.PSlot, MeterSlotType))
            seriesList.Add(info)
        End If
        Return seriesList
    End Function

    ''' <summary>
    ''' A single series with only a name and a slot; colors and marker keep the series type's
    ''' defaults, unlike the combo-box overloads.
    ''' </summary>
    Friend Shared Function getSeries_infomation_Linear(ByVal sName As String, ByVal PSlot As Short) As List(Of PCLinkMSChart.Series_infomation_Linear)
        Dim seriesList As New List(Of PCLinkMSChart.Series_infomation_Linear)
        Dim info As New PCLinkMSChart.Series_infomation_Linear(sName)
        info.PSlot = PSlot
        seriesList.Add(info)
        Return seriesList
    End Function

    Friend Shared Function getSeries_infomation_Time(ByVal sName As String, ByVal PSlot As Short) As List(Of PCLinkMSChart.Series_infomation_Time)
        Dim seriesList As New List(Of PCLinkMSChart.Series_infomation_Time)
        Dim info As New PCLinkMSChart.Series_infomation_Time(sName)
        info.PSlot = PSlot
        seriesList.Add(info)
        Return seriesList
    End Function

    Friend Shared Function getSeries_infomation_Week(ByVal sName As String, ByVal PSlot As Short) As List(Of PCLinkMSChart.Series_infomation_Week)
        Dim seriesList As New List(Of PCLinkMSChart.Series_infomation_Week)
        Dim info As New PCLinkMSChart.Series_infomation_Week(sName)
        info.PSlot = PSlot
        seriesList.Add(info)
        Return seriesList
    End Function

    ''' <summary>
    ''' Sets the chart legend's X offset and width change for the current language. A single series
    ''' (iCount 1) gets 0 and 0. With more series, Hebrew gets 20 and −35, Czech 15 and −25, Spanish
    ''' 7 and −10, and every other language 10 and −15.
    ''' </summary>
    Friend Shared Sub Legend_Convert(ByVal iCount As Integer, ByRef f_X As Single, ByRef f_Width As Single)
        Select Case My.Settings.SLang
            Case MeterLingua_Language.portugues
                If iCount = 1 Then
                    f_X = 0
                    f_Width = 0
                Else
                    f_X = 10
                    f_Width = -15
                End If
            Case MeterLingua_Language.Espanol
                If iCount = 1 Then
                    f_X = 0
                    f_Width = 0
                Else
                    f_X = 7
                    f_Width = -10
                End If
            Case 1, 2, MeterLingua_Language.Magyar, MeterLingua_Language.Deutsch, 8, MeterLingua_Language.Francais, _
                 MeterLingua_Language.Italiano, MeterLingua_Language.Polski, MeterLingua_Language.Nederl, MeterLingua_Language.Romanian, _
                 MeterLingua_Language.Croatian, MeterLingua_Language.Latvian, MeterLingua_Language.Lithuanian, MeterLingua_Language.Estonian
                If iCount = 1 Then
                    f_X = 0
                    f_Width = 0
                Else
                    f_X = 10
                    f_Width = -15
                End If
            Case MeterLingua_Language.Hebrew
                If iCount = 1 Then
                    f_X = 0
                    f_Width = 0
                Else
                    f_X = 20
                    f_Width = -35
                End If
            Case MeterLingua_Language.Czech
                If iCount = 1 Then
                    f_X = 0
                    f_Width = 0
                Else
                    f_X = 15
                    f_Width = -25
                End If
            Case Else
                If iCount = 1 Then
                    f_X = 0
                    f_Width = 0
                Else
                    f_X = 10
                    f_Width = -15
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Blood-pressure legend values, with no single-series case: Portuguese 15 and −25, Spanish 10
    ''' and −20, every other language 15 and −30.
    ''' </summary>
    Friend Shared Sub Legend_Convert_BP(ByRef f_X As Single, ByRef f_Width As Single)
        Select Case My.Settings.SLang
            Case MeterLingua_Language.portugues
                f_X = 15
                f_Width = -25
            Case MeterLingua_Language.Espanol
                f_X = 10
                f_Width = -20
            Case 1, 2, MeterLingua_Language.Magyar, MeterLingua_Language.Deutsch, 8, MeterLingua_Language.Francais, _
                 MeterLingua_Language.Italiano, MeterLingua_Language.Polski, MeterLingua_Language.Nederl, MeterLingua_Language.Hebrew, _
                 MeterLingua_Language.Romanian, MeterLingua_Language.Croatian, MeterLingua_Language.Czech, MeterLingua_Language.Latvian, _
                 MeterLingua_Language.Lithuanian, MeterLingua_Language.Estonian
                f_X = 15
                f_Width = -30
            Case Else
                f_X = 15
                f_Width = -30
        End Select
    End Sub

    ''' <summary>
    ''' Returns the widest of the combo box's own width and the measured text of each item's
    ''' ToString(), truncated to whole pixels, so the result is never narrower than the combo box.
    ''' </summary>
    Friend Shared Function getComboboxDropDownWidth_1(ByVal comboBox As ComboBox, ByVal g As Graphics) As Integer
        Dim iWidth As Integer = comboBox.Width
        For k As Integer = 0 To comboBox.Items.Count - 1
            Dim size As SizeF = g.MeasureString(comboBox.Items(k).ToString(), comboBox.Font)
            If iWidth < CInt(Math.Truncate(size.Width)) Then
                iWidth = CInt(Math.Truncate(size.Width))
            End If
        Next
        Return iWidth
    End Function

    ''' <summary>
    ''' Same measurement, taken from a table's Display column. An exception stops the scan, and the
    ''' widest value found so far is returned.
    ''' </summary>
    Friend Shared Function getComboboxDropDownWidth(ByVal dtItems As DataTable, ByVal comboBox As ComboBox, ByVal g As Graphics) As Integer
        Dim iWidth As Integer = comboBox.Width
        Try
            For k As Integer = 0 To dtItems.Rows.Count - 1
                Dim sText As String = dtItems.Rows(k)("Display").ToString()
                Dim size As SizeF = g.MeasureString(sText, comboBox.Font)
                If iWidth < CInt(Math.Truncate(size.Width)) Then
                    iWidth = CInt(Math.Truncate(size.Width))
                End If
            Next
        Catch
        End Try
        Return iWidth
    End Function

    ''' <summary>
    ''' Same measurement for any column and font, starting from a given width; exceptions are not
    ''' caught here.
    ''' </summary>
    Friend Shared Function getComboboxDropDownWidth(ByVal iWidth As Integer, ByVal dtItems As DataTable, ByVal sColumnName As String, ByVal g As Graphics, ByVal font As Font) As Integer
        Dim iMaxWidth As Integer = iWidth
        For Each dr As DataRow In dtItems.Rows
            Dim size As SizeF = g.MeasureString(dr(sColumnName).ToString(), font)
            If iMaxWidth < CInt(Math.Truncate(size.Width)) Then
                iMaxWidth = CInt(Math.Truncate(size.Width))
            End If
        Next
        Return iMaxWidth
    End Function

    ''' <summary>
    ''' Variant with a named column that adds a 5-pixel margin whenever an item is at least as wide
    ''' as the current width. Example: a combo of 100 and an item measuring 100.7 truncate to 100,
    ''' 100 ≤ 100, so the result is 105.
    ''' </summary>
    Friend Shared Function getComboboxDropDownWidth(ByVal dtItems As DataTable, ByVal comboBox As ComboBox, ByVal g As Graphics, ByVal sShowName As String) As Integer
        Dim iWidth As Integer = comboBox.Width
        Try
            For k As Integer = 0 To dtItems.Rows.Count - 1
                Dim sText As String = dtItems.Rows(k)(sShowName).ToString()
                Dim size As SizeF = g.MeasureString(sText, comboBox.Font)
                If iWidth <= CInt(Math.Truncate(size.Width)) Then
                    iWidth = CInt(Math.Truncate(size.Width)) + 5
                End If
            Next
        Catch
        End Try
        Return iWidth
    End Function

    ''' <summary>
    ''' Word-wraps the label's text into lines no wider than the gap from the label's left edge to
    ''' iLocation_X, measured with g. Lines are joined with CRLF. Earlier lines are trimmed, while
    ''' the last line keeps its trailing space. With a 100-pixel gap and words about 40 pixels wide,
    ''' roughly two words fit per line.
    ''' </summary>
    Friend Shared Function stringWrap(ByVal label As Label, ByVal iLocation_X As Integer, ByVal g As Graphics) As String
        Dim words() As String = label.Text.Split(" "c)
        Dim lines As New List(Of String)
        Dim maxWidth As Integer = iLocation_X - label.Location.X
        Dim line As String = String.Empty
        Dim result As String
        For k As Integer = 0 To words.Length - 1
            Dim size As SizeF = g.MeasureString(words(k), label.Font)
            ' An empty line accepts the next word whatever its width, so a word wider than
            ' maxWidth gets a line of its own instead of being retried forever.
            If g.MeasureString(line, label.Font).Width + CInt(Math.Truncate(size.Width)) < maxWidth OrElse line = String.Empty Then
                line = line & words(k) & " "
            Else
                ' Stepping k back makes the For loop retry the same word on the new empty line.
                k -= 1
                lines.Add(line.TrimEnd(" "c))
                line = String.Empty
            End If
        Next
        If line <> String.Empty Then
            lines.Add(line)
        End If
        result = String.Empty
        For Each sLine As String In lines
            result = result & sLine & vbCrLf
        Next
        ' Removes the CRLF appended after the last line.
        result = result.TrimEnd(New Char() {ControlChars.Cr, ControlChars.Lf})
        Return result
    End Function

    ''' <summary>
    ''' Checks typed input against a range in the stored scale. ValueChangeByUnit converts the text
    ''' back, and the test includes MinV and MaxV. OverValue receives MaxV in the display unit for a
    ''' message: a glucose maximum of 600 in mmol/L becomes "33.3", and "33.4" (601.2 stored) fails.
    ''' Types without a case leave OverValue unchanged.
    ''' </summary>
    Friend Shared Function CheckTypeAndRange(ByVal ValueType As Integer, ByVal inputValue As String, ByVal MinV As Single, ByVal MaxV As Single, ByRef OverValue As String) As Boolean
        Select Case ValueType
            Case GetDBData.MeasureType.Glucose, GetDBData.MeasureType.Glucose_Gen, GetDBData.MeasureType.Glucose_AC, GetDBData.MeasureType.Glucose_PC
                OverValue = sBGValueTransfer(MaxV, MeterRound.Round_4To5)
            Case GetDBData.MeasureType.Ketone, GetDBData.MeasureType.Ketone_Gen, GetDBData.MeasureType.Ketone_AC, GetDBData.MeasureType.Ketone_PC
                OverValue = sKetoneValueTransfer(MaxV, MeterRound.Round_4To5)
            Case GetDBData.MeasureType.CHOL, GetDBData.MeasureType.CHOL_Gen, GetDBData.MeasureType.CHOL_AC, GetDBData.MeasureType.CHOL_PC
                OverValue = sCHOLValueTransfer(MaxV, MeterRound.Round_4To5)
            Case GetDBData.MeasureType.UA, GetDBData.MeasureType.UA_Gen, GetDBData.MeasureType.UA_AC, GetDBData.MeasureType.UA_PC
                OverValue = sUAValueTransfer(MaxV, MeterRound.Round_4To5)
            Case GetDBData.MeasureType.Lactate, GetDBData.MeasureType.Lactate_Gen, GetDBData.MeasureType.Lactate_AC, GetDBData.MeasureType.Lactate_PC
                OverValue = sLACValueTransfer(MaxV, MeterRound.Round_4To5)
            Case GetDBData.MeasureType.Hb, GetDBData.MeasureType.Hb_Gen, GetDBData.MeasureType.Hb_AC, GetDBData.MeasureType.Hb_PC
                OverValue = sHBValueTransfer(MaxV, MeterRound.Round_4To5)
            Case GetDBData.MeasureType.Thermo
                OverValue = sThermoValueTransfer(MaxV, MeterRound.Round_4To5)
            Case GetDBData.MeasureType.BP_Sys, GetDBData.MeasureType.BP_Dia
                OverValue = sBPValueTransfer(MaxV, MeterRound.Round_4To5)
        End Select
        ' Convert.ToSingle parses with the current culture, the same culture in which
        ' ValueChangeByUnit wrote the text; unparseable input throws here or in ValueChangeByUnit.
        Dim fValue As Single = Convert.ToSingle(ValueChangeByUnit(ValueType, inputValue))
        If fValue >= MinV AndAlso fValue <= MaxV Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Rounding codes stored per meter (MPRound, BPRound, IrtRound) and cast by getMeterRound.
    ''' Round_Floor uses myRoundFloor, Round_4To5 uses Round4To5, and Round_Carry uses myRound2 in
    ''' converters whose Case Else handles it. Ketone, lactate and Hb floor for anything other than
    ''' Round_4To5.
    ''' </summary>
    Friend Enum MeterRound
        Round_Floor
        Round_4To5
        Round_Carry
    End Enum

    ''' <summary>
    ''' Several names share a value: MP and BG are 0, while BP, _BP_Self and PressureType are 1. A
    ''' cast from a stored number therefore matches by value, and a Select Case on ParasType.MP also
    ''' catches BG.
    ''' </summary>
    Public Enum ParasType
        MP = 0
        BP = 1
        IRT = 2
        Is2in1 = 3
        BG = 0
        _BP_Self = 1
        PressureType = 1
        BP1_Sys_Target = 9
        BP1_Dia_Target = 10
        BP1_HR_Target = 11
    End Enum
    ''' <summary>
    ''' Each unit is a distinct power of two from 1 to 4096. The unit settings and getUnitString
    ''' work with one value at a time.
    ''' </summary>
    Public Enum UnitType
        'BC
        mgdL = 1
        'BC
        mmolL = 2
        'BC
        umolL = 4
        'SC
        gdL = 8
        'SC
        percentage = 16
        'BC
        mmHg = 32
        'BC
        Kpa = 64
        'BC
        C = 128
        'BC
        F = 256
        'BP
        cm = 512
        'BP
        Feet_Inch = 1024
        'BC
        kg = 2048
        'BC
        bounds = 4096
    End Enum
    ''' <summary>
    ''' Both equals Cable Or Wireless (1 Or 2). update_Now_UserProfile_MeterConnectInfo stores only
    ''' Cable or Wireless, as text.
    ''' </summary>
    Public Enum DB_ConWayShow
        Cable = 1
        Wireless = 2
        Both = 3
    End Enum
    ''' <summary>
    ''' Measure codes passed as iMP to getTarget and getTarget_2, and the base of MetergraphType.
    ''' HCT has primary and subordinate codes; getTarget without a slot returns targets only for
    ''' Primary.
    ''' </summary>
    Public Enum DB_MPType
        Glucose = 0
        Ketone = 1
        CHOL = 2
        UA = 3
        Lactate = 4
        HB = 5
        HCT_Primary = 6
        HCT_Subordinate = 7
        IRT = 8
        BP_Sys = 9
        BP_Dia = 10
        BP_HR = 11
    End Enum
    Public Enum DateRange
        Month_1 = 1
        Month_2 = 2
        halfyear = 3
        year = 4
        All = 99
        Userdefine = 100
    End Enum
    'MeterSlot定義
    Public Enum MeterSlotType
        Gen = 0
        AC = 1
        PC = 2
        QC = 3
        Exercise = 4
        BedTime = 5
        ''' <summary>
        ''' All = 99 equals SlotRange.All, so getTarget's test against SlotRange.All and the series
        ''' builders' test against MeterSlotType.All treat the same combo value as All.
        ''' </summary>
        All = 99
    End Enum
    Public Enum ReadWriteTargetRange
        fail = 0
        pass = 1
        NoSupport = 2
    End Enum
    ''' <summary>
    ''' Time-of-day slots returned by findTimeSlot, numbered 1–8 in the order of the SlotTime
    ''' boundaries; 0 means no slot matched.
    ''' </summary>
    Public Enum SlotRange
        Morning = 1
        Before_breakfast = 2
        After_breakfast = 3
        Before_lunch = 4
        After_lunch = 5
        Before_dinner = 6
        After_dinner = 7
        Night = 8
        All = 99
    End Enum
    Public Enum TargetType
        UpperTarget
        LowerTarget
        UpperSysTarget
        LowerSysTarget
        UpperDiaTarget
        LowerDiaTarget
        UpperThermoTarget
        LowerThermoTarget
        UpperTarget_1
        LowerTarget_1
        UpperThermoTarget1
        LowerThermoTarget1
    End Enum
    Public Enum UserDataType
        Name
        Birthdat
        Sex
        Height
        Height1
        Height2
        Weight
    End Enum
    ' Members and enums the screens name: values follow the sibling enums above (MeterSlotType,
    ' UnitType, DB_MPType) and the literal numbers beside each use.
    Public Enum DB_MeterSlotType
        TwentyFourHourPP = 3
    End Enum
    Public Enum SlotTypeEnum
        PARA1AVG = 3
    End Enum
    ''' <summary>
    ''' Only rows with status normal (0) enter the MP and temperature report statistics.
    ''' </summary>
    Public Enum EnumPMeasuredStatus
        normal = 0
        underLow = 1
        overHi = 2
    End Enum
    Public Enum EnumSMeasuredStatus
        normal = 0
        underLow = 1
        overHi = 2
    End Enum
    Public Enum SBPUnitEnum
        mmHG = UnitType.mmHg
    End Enum
    Public Enum HeightUnit
        cm = UnitType.cm
    End Enum
    Public Enum SHeightUnitEnum
        cm = UnitType.cm
    End Enum
    Public Enum WeightUnit
        kg = UnitType.kg
    End Enum
    Public Enum SWeightUnitEnum
        kg = UnitType.kg
    End Enum
    ''' <summary>
    ''' Names BPChartGroup's values: Serial is 0, Average_Time 1 and Average_Week 2.
    ''' </summary>
    Public Enum ChartGroup
        Serial = BPChartGroup.byDay
        Average_Time = BPChartGroup.byTime
        Average_Week = BPChartGroup.byWeekDay
    End Enum
    Public Enum BPChartGroup
        byDay = 0
        byTime = 1
        byWeekDay = 2
    End Enum
    ''' <summary>
    ''' The same numbers as DB_MPType from Glucose through HCT_Primary (0–6), used as the input of
    ''' DB_MP_Convert2_DLL.
    ''' </summary>
    Public Enum MetergraphType
        Glucose = DB_MPType.Glucose
        Ketone = DB_MPType.Ketone
        CHOL = DB_MPType.CHOL
        UA = DB_MPType.UA
        Lactate = DB_MPType.Lactate
        Hb = DB_MPType.HB
        HCT = DB_MPType.HCT_Primary
    End Enum
    ''' <summary>
    ''' Languages by LanguageName.AutoNo (My.Settings.SLang). 1, 2 and 8 are written as literals
    ''' where they are meant, so no member takes them.
    ''' </summary>
    Public Enum MeterLingua_Language
        portugues = 4
        Espanol = 5
        Magyar = 6
        Deutsch = 7
        Francais = 10
        Slovensk = 12
        Italiano = 13
        Polski = 15
        Nederl = 16
        Hebrew = 18
        Romanian = 21
        Croatian = 22
        Czech = 23
        Latvian = 24
        Lithuanian = 25
        Estonian = 26
    End Enum
    ''' <summary>
    ''' Polish shares Polski's value of 15; the other members continue after Estonian's 26.
    ''' </summary>
    Public Enum CultureLanguage
        Polish = MeterLingua_Language.Polski
        Russia = 27
        Cyprus = 28
        Bulgaria = 29
        Greek = 30
    End Enum

End Class
