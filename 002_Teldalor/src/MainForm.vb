' Runs the application's main window. On load it fills the shared meter, language and
' software-setting tables in PublicFunction. If no user exists, it seeds My.Settings from the
' software defaults and opens first-user setup; otherwise it fills the user combo and applies that
' user's settings. setLocalResource turns a language number into a culture through dt_Lang, sets
' the thread cultures and relabels the menu from the resource file. OpenPanel keeps one content
' control in Panel2, chosen by a menu code that it saves in P_Panel, and REflashCombo reloads the
' users, their settings and that panel in order. The form can be dragged by its own surface, is
' clipped to rounded corners, and shows hover panels PB1–PB5 for areas PA1–PA5.
Imports System.Globalization
Imports System.Resources
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.IO


Public Class MainForm
    Private myDT As New DataTable
    ''' <summary>
    ''' Display pattern for dates, shared by all views; setLocalResource replaces it only when the
    ''' database version is 108 or higher and a supported-format row matches the saved setting.
    ''' </summary>
    Public Shared sDateFormat As String = "dd/MM/yyyy"
    Public Shared sTimeFormat As String = "HH:mm"
    Public Shared MSChart_color As New PCLinkMSChart.Chart_Color
    '原滑鼠的位置與表單的左上角之間的偏移量 
    Private mouse_offset As Point
    ''' <summary>
    ''' Rebuilt on every setLocalResource call, so it is Nothing until a language has been applied;
    ''' Label2_Click reads it for its message text.
    ''' </summary>
    Public rm As ResourceManager
    Public ifAddComboxData As Boolean
    ''' <summary>
    ''' Code of the last content panel OpenPanel built; REflashCombo reopens it so the view survives
    ''' a reload of users.
    ''' </summary>
    Public P_Panel As Short
    Public Shared APP_Title As String = String.Empty
    Public Shared APPLang As String = "en-US"
    ''' <summary>
    ''' Captured once in the constructor, before setLocalResource changes the thread culture, so it
    ''' keeps the machine's starting culture.
    ''' </summary>
    Public Shared OriginalCulture As CultureInfo = Nothing
    Private Shared defaultInstance As MainForm
    Sub New()
        InitializeComponent()
        Dim sVersion As String() = Application.ProductVersion.Split(CChar("."))
        Me.Label_Version.Text = String.Format("VER : {0}.{1}", sVersion(0), sVersion(1))
        ' The first instance built in any way becomes the default, but only an instance built by
        ' Default gets the FormClosed handler that clears this field.
        If defaultInstance Is Nothing Then defaultInstance = Me
        OriginalCulture = New CultureInfo(CultureInfo.CurrentCulture.CompareInfo.Name, True)
        APPLang = CultureInfo.CurrentCulture.CompareInfo.Name
    End Sub
    ''' <summary>
    ''' Lazily creates the shared instance and, when the form closes, clears the field so the next
    ''' read builds a fresh form.
    ''' </summary>
    Public Shared ReadOnly Property [Default]() As MainForm
        Get
            If defaultInstance Is Nothing Then
                defaultInstance = New MainForm()
                AddHandler defaultInstance.FormClosed, AddressOf defaultInstance_FormClosed
            End If
            Return defaultInstance
        End Get
    End Property
    Private Shared Sub defaultInstance_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        defaultInstance = Nothing
    End Sub

    ''' <summary>
    ''' Order matters here: the three shared tables must be loaded before the user-count branch,
    ''' because both branches and AdjustObj read row 0 of dt_SoftSetting.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The title comes from AssemblyTitleAttribute; if it is missing, the exception is
            ' swallowed and APP_Title stays empty, which then shows as the window and message-box
            ' caption.
            Dim attr As Type = GetType(System.Reflection.AssemblyTitleAttribute)
            APP_Title = CType(GetType(MainForm).Assembly.GetCustomAttributes(attr, False)(0), System.Reflection.AssemblyTitleAttribute).Title
        Catch
        End Try
        Try
            ' Makes relative file paths resolve against the executable's folder, whatever folder
            ' it was started from; a failure is ignored and the old directory stays current.
            System.IO.Directory.SetCurrentDirectory(Application.StartupPath)   '更改當前目錄為執行檔所在的目錄
        Catch
        End Try

        PublicFunction.dt_AllMeter = PublicFunction.getMeterInfo_ALL()
        PublicFunction.dt_Lang = PublicFunction.getLanguageName_ALL()
        PublicFunction.dt_SoftSetting = PublicFunction.getSoftwareSetting_ALL()

        ' With no users yet, the stored settings are reset and every unit default is copied from
        ' row 0 of the software-setting table before the setup dialog opens.
        If PublicFunction.getUserCount <= 0 Then    '沒建立UserID
            My.Settings.Default.Reset() 'Reset Setting

            My.Settings.Default.SLang = dt_SoftSetting.Rows(0).Item("InitialLang")
            My.Settings.Default.SHeightUnit = dt_SoftSetting.Rows(0).Item("Default_HeightUnit")
            My.Settings.Default.SWeightUnit = dt_SoftSetting.Rows(0).Item("Default_WeightUnit")
            My.Settings.Default.GlucoseUnit = dt_SoftSetting.Rows(0).Item("Default_GlucoseUnit")
            My.Settings.Default.KetoneUnit = dt_SoftSetting.Rows(0).Item("Default_KetoneUnit")
            My.Settings.Default.CHOLUnit = CInt(dt_SoftSetting.Rows(0).Item("Default_CHOLUnit"))
            My.Settings.Default.UAUnit = CInt(dt_SoftSetting.Rows(0).Item("Default_UAUnit"))
            My.Settings.Default.LactateUnit = CInt(dt_SoftSetting.Rows(0).Item("Default_LactateUnit"))
            My.Settings.Default.HbUnit = CInt(dt_SoftSetting.Rows(0).Item("Default_HbUnit"))
            My.Settings.Default.HCTUnit = CInt(dt_SoftSetting.Rows(0).Item("Default_HCTUnit"))
            My.Settings.Default.SBPUnit = dt_SoftSetting.Rows(0).Item("Default_BPUnit")
            My.Settings.Default.SThermoUnit = dt_SoftSetting.Rows(0).Item("Default_IRTUnit")
            ' The Default_DateFormat column is read only for database version 108 and up; at 107
            ' the setting keeps its reset value.
            If CInt(dt_SoftSetting.Rows(0).Item("DBVersion")) >= 108 Then
                My.Settings.Default.DateFormat = CInt(dt_SoftSetting.Rows(0).Item("Default_DateFormat"))
            End If

            ' The language is applied before the setup dialog is shown, so that dialog and the
            ' menu already use the default language.
            setLocalResource(My.Settings.Default.SLang.ToString)
            Dim fa As New AddNewUser(AddNewUser.FType.InitialApp)
            fa.ShowDialog()
        Else
            ' For existing users this fills the combo, loads the selected user's settings and
            ' language, and rebuilds the content panel.
            REflashCombo()
        End If
        AdjustObj()
        ' Runs after the layout work because the rounded region is cut from the form's size at
        ' this moment.
        adjustForm()

        ' The show flags are copied into settings only after AdjustObj has used the same columns
        ' to hide menu items.
        My.Settings.Default.MPShow = dt_SoftSetting.Rows(0).Item("MPShow")
        My.Settings.Default.BPShow = dt_SoftSetting.Rows(0).Item("BPShow")
        My.Settings.Default.IRTShow = dt_SoftSetting.Rows(0).Item("IRTShow")
    End Sub
    Private Sub SoftwareSetting_2_UserTargetRange()
    End Sub

    ''' <summary>
    ''' Lang is the language row's AutoNo as text; if no row matches, the culture falls back to
    ''' en-US. All captions are fetched again, so this must run after any change to SLang.
    ''' </summary>
    Public Sub setLocalResource(ByVal Lang As String)
        Dim sLanguage As String = "en-US"
        For Each dr As DataRow In dt_Lang.Rows
            If dr.Item("AutoNo").ToString.Equals(Lang) Then
                sLanguage = dr.Item("LangResName").ToString
                Exit For
            End If
        Next
        Dim objCI As CultureInfo = New CultureInfo(sLanguage, True)
        ' The UI culture selects which resource strings rm returns, and CurrentCulture drives
        ' number and date formatting; both are set to the same language.
        Thread.CurrentThread.CurrentUICulture = New CultureInfo(sLanguage)
        objCI = New CultureInfo(sLanguage, True)
        Thread.CurrentThread.CurrentCulture = objCI
        APPLang = CultureInfo.CurrentCulture.CompareInfo.Name
        ' The base name must match the embedded resource path in this assembly, or every GetString
        ' call finds nothing.
        rm = New ResourceManager("Teldalor.LocalResource.Teldalor", Reflection.Assembly.GetExecutingAssembly)
        Me.Text = APP_Title
        MI1_1.LabelStr = rm.GetString("Download")
        MI2_1.LabelStr = rm.GetString("MP")
        MI2_2.LabelStr = rm.GetString("BP")
        MI2_3.LabelStr = rm.GetString("Thermo")
        MI3_1.LabelStr = rm.GetString("MP")
        MI3_2.LabelStr = rm.GetString("BP")
        MI3_3.LabelStr = rm.GetString("Thermo")
        MI4_1.LabelStr = rm.GetString("MP")
        MI4_2.LabelStr = rm.GetString("BP")
        MI4_3.LabelStr = rm.GetString("Thermo")
        MI5_1.LabelStr = rm.GetString("MainForm_MI5_1")
        MI5_2.LabelStr = rm.GetString("MainForm_MI5_2")
        MI5_3.LabelStr = rm.GetString("MainForm_MI5_3")

        ' A throwaway MenuItem used only for its Cover method, which gives a font size for each
        ' header text so longer translations get a suitable size.
        Dim mi As New MenuItem
        MI2_0.Text = rm.GetString("MainForm_MI2_0")
        MI2_0.Font = New System.Drawing.Font("Arial", mi.Cover(MI2_0.Text), System.Drawing.FontStyle.Bold)
        MI3_0.Text = rm.GetString("MainForm_MI3_0")
        MI3_0.Font = New System.Drawing.Font("Arial", mi.Cover(MI3_0.Text), System.Drawing.FontStyle.Bold)
        MI4_0.Text = rm.GetString("MainForm_MI4_0")
        MI4_0.Font = New System.Drawing.Font("Arial", mi.Cover(MI4_0.Text), System.Drawing.FontStyle.Bold)

        MI1_1.ClearImage()
        MI2_1.ClearImage()
        MI2_2.ClearImage()
        MI2_3.ClearImage()
        MI3_1.ClearImage()
        MI3_2.ClearImage()
        MI3_3.ClearImage()
        MI4_1.ClearImage()
        MI4_2.ClearImage()
        MI4_3.ClearImage()
        MI5_1.ClearImage()
        MI5_2.ClearImage()
        MI5_3.ClearImage()

        LabelPresentUserName.Text = rm.GetString("UserProfile_UserID")
        Label2.Text = rm.GetString("AddNewUser")
        Label3.Text = rm.GetString("DeleteUser")

        ' The label width changes with the translated text, so the combo is moved to start 5 px
        ' past the label's right edge; its y stays fixed at 48.
        CBox_UserName.Location = New Point(LabelPresentUserName.Location.X + LabelPresentUserName.Width + 5, 48)

        ' Each row whose Value equals the saved DateFormat number sets the display pattern, so the
        ' last match wins; with no match, sDateFormat keeps whatever it held before.
        If CInt(dt_SoftSetting.Rows(0).Item("DBVersion")) >= 108 Then
            For Each dr As DataRow In PublicFunction.getSoftwareSettingSupportUnit(GetDBData.MeasureType.Date_Format).Rows
                If dr.Item("Value").ToString.Equals(My.Settings.Default.DateFormat.ToString) Then
                    sDateFormat = dr.Item("Display").ToString
                End If
            Next

        End If
    End Sub
    ''' <summary>
    ''' Reloads all profiles and lists their UserIDs. The string array stored in Tag runs parallel
    ''' to the combo items, so combo index i maps to aUserID(i). The saved SUserID is preselected,
    ''' or index 0 if it is not found.
    ''' </summary>
    Public Sub REflashUserName()
        PublicFunction.dt_ALL_UserProfile = getUserProfile_ALL()
        '----載入ComBox
        CBox_UserName.Items.Clear()
        Dim iSelected As Integer = 0
        Dim iIndex_UID As Integer = 0
        ' The array is sized to the row count, which matches the items added below one for one.
        Dim aUserID(dt_ALL_UserProfile.Rows.Count - 1) As String
        For Each dr As DataRow In dt_ALL_UserProfile.Rows
            aUserID(iIndex_UID) = dr.Item("UserID").ToString
            CBox_UserName.Items.Add(dr.Item("UserID").ToString)
            If dr.Item("UserID").ToString.Equals(My.Settings.Default.SUserID) Then
                iSelected = iIndex_UID
            End If
            iIndex_UID += 1
        Next
        CBox_UserName.Tag = aUserID
        ' Setting SelectedIndex in code does not raise SelectionChangeCommitted, so filling the
        ' combo does not trigger LoadUserSetting a second time.
        CBox_UserName.SelectedIndex = iSelected

        'ComboBox（下拉式列表方塊）的寬度改為依Text的最長字串來呈現寬度
        Dim ObjGraphics As Graphics = Me.CreateGraphics()
        ' The drop-down width is measured from the items' text with the form's Graphics, which is
        ' disposed right after to free the GDI handle.
        CBox_UserName.DropDownWidth = PublicFunction.getComboboxDropDownWidth_1(CBox_UserName, ObjGraphics)
        ObjGraphics.Dispose()
    End Sub
    ''' <summary>
    ''' Scans the loaded profiles for a matching UserNo and returns that row's UserName, or an empty
    ''' string when no row matches.
    ''' </summary>
    Private Function FindUserNamebyNo(ByVal No As String) As String
        Dim UserName As String = String.Empty

        For Each dr As DataRow In PublicFunction.dt_ALL_UserProfile.Rows
            If dr.Item("UserNo").ToString.Equals(No) Then
                UserName = dr.Item("UserName").ToString
                Exit For
            End If
        Next
        Return UserName
    End Function

    ''' <summary>
    ''' The order is required: LoadUserSetting reads the Tag array that REflashUserName builds, and
    ''' the final OpenPanel restores the panel that was showing before LoadUserSetting reset it.
    ''' </summary>
    Public Sub REflashCombo()
        REflashUserName()
        LoadUserSetting(CBox_UserName.SelectedIndex)
        Panel2.Controls.Clear()
        OpenPanel(P_Panel)
    End Sub


    ''' <summary>
    ''' Implements dragging: the offset saved on MouseDown is the negative client point, so a press
    ''' at client (100,20) with the cursor at screen (500,300) moves the form to (400,280). Any move
    ''' over the form's own surface also hides every hover panel.
    ''' </summary>
    Private Sub MainForm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim mousePos As Point = Control.MousePosition
            mousePos.Offset(mouse_offset.X, mouse_offset.Y)
            Location = mousePos
        End If
        PB1.Visible = False
        PB2.Visible = False
        PB3.Visible = False
        PB4.Visible = False
        PB5.Visible = False
    End Sub

    ''' <summary>
    ''' Hides the meter, blood-pressure and thermometer items in all three menu groups according to
    ''' the software settings, then shifts the visible items up into the freed slots.
    ''' </summary>
    Private Sub AdjustObj()
        Dim ifMP As Boolean = False
        Dim ifBP As Boolean = False
        Dim ifIRT As Boolean = False

        Dim iShow As Integer = -1

        If dt_SoftSetting.Rows.Count > 0 Then
            ' TryParse sets iShow to 0 when the text is not a number, so a bad or empty value
            ' hides that item; reusing iShow is safe because every call overwrites it.
            Integer.TryParse(dt_SoftSetting.Rows(0).Item("MPSHow").ToString, iShow)
            If iShow > 0 Then
                ifMP = True
            End If

            Integer.TryParse(dt_SoftSetting.Rows(0).Item("BPShow").ToString, iShow)
            If iShow > 0 Then
                ifBP = True
            End If

            Integer.TryParse(dt_SoftSetting.Rows(0).Item("IRTShow").ToString, iShow)
            If iShow > 0 Then
                ifIRT = True
            End If
        End If

        MI2_1.Visible = ifMP : MI3_1.Visible = ifMP : MI4_1.Visible = ifMP

        MI2_2.Visible = ifBP : MI3_2.Visible = ifBP : MI4_2.Visible = ifBP

        MI2_3.Visible = ifIRT : MI3_3.Visible = ifIRT : MI4_3.Visible = ifIRT

        ' The assignments move items upward. When MP is hidden and BP and IRT are shown, IRT must
        ' take BP's old slot before BP moves into MP's slot, or both would end up at the same
        ' place. When all three are shown, or only IRT is hidden, nothing moves.
        If ifMP = False And ifBP = True And ifIRT = True Then
            MI2_3.Location = MI2_2.Location : MI3_3.Location = MI3_2.Location : MI4_3.Location = MI4_2.Location
            MI2_2.Location = MI2_1.Location : MI3_2.Location = MI3_1.Location : MI4_2.Location = MI4_1.Location
        ElseIf ifMP = True And ifBP = False And ifIRT = True Then
            MI2_3.Location = MI2_2.Location : MI3_3.Location = MI3_2.Location : MI4_3.Location = MI4_2.Location
        ElseIf ifMP = False And ifBP = True And ifIRT = False Then
            MI2_2.Location = MI2_1.Location : MI3_2.Location = MI3_1.Location : MI4_2.Location = MI4_1.Location
        ElseIf ifMP = False And ifBP = False And ifIRT = True Then
            MI2_3.Location = MI2_1.Location : MI3_3.Location = MI3_1.Location : MI4_3.Location = MI4_1.Location
        End If

        ' Placed again here for the first-run path, where the label text is set by
        ' setLocalResource before this runs.
        Me.CBox_UserName.Location = New Point(LabelPresentUserName.Location.X + LabelPresentUserName.Width + 5, 48)

    End Sub
    ''' <summary>
    ''' MouseLeave also fires when the pointer moves onto a child control, so the panel is hidden
    ''' only if the real pointer position is outside its screen bounds.
    ''' </summary>
    Private Sub PB_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB2.MouseLeave, PB4.MouseLeave, PB3.MouseLeave, PB5.MouseLeave, PB1.MouseLeave
        CType(sender, Panel).Visible = inPB(CType(sender, Panel))
    End Sub
    ''' <summary>
    ''' Converts the panel's origin to screen coordinates and tests the pointer with strict
    ''' inequalities, so the edge pixels count as outside; a panel at screen x 100 with width 50
    ''' accepts x from 101 to 149.
    ''' </summary>
    Private Function inPB(ByVal pb As Panel) As Boolean
        Dim pointerPos As New Point(Control.MousePosition.X, Control.MousePosition.Y)
        Dim panelOrigin As Point = pb.PointToScreen(New Point(0, 0))

        If pointerPos.X > panelOrigin.X Then
            If Control.MousePosition.X < panelOrigin.X + pb.Width Then
                If Control.MousePosition.Y > panelOrigin.Y Then
                    If Control.MousePosition.Y < panelOrigin.Y + pb.Height Then
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Hides every hover panel first, then shows only the one paired by name with the area entered,
    ''' such as PA3 to PB3, so at most one is visible at a time.
    ''' </summary>
    Private Sub PA_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PA1.MouseEnter, PA2.MouseEnter, PA3.MouseEnter, PA4.MouseEnter, PA5.MouseEnter
        PB1.Visible = False
        PB2.Visible = False
        PB3.Visible = False
        PB4.Visible = False
        PB5.Visible = False

        If CType(sender, Panel).Name = "PA1" Then
            PB1.Visible = True
        ElseIf CType(sender, Panel).Name = "PA2" Then
            PB2.Visible = True
        ElseIf CType(sender, Panel).Name = "PA3" Then
            PB3.Visible = True
        ElseIf CType(sender, Panel).Name = "PA4" Then
            PB4.Visible = True
        ElseIf CType(sender, Panel).Name = "PA5" Then
            PB5.Visible = True
        End If
    End Sub

    Private Sub PBB_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CType(sender, PictureBox).Visible = False
    End Sub
    ''' <summary>
    ''' Codes 1 to 13 each build one content control sized to Panel2 and record the code in P_Panel.
    ''' Any other value only clears Panel2. The control it held is disposed, as each is built anew.
    ''' </summary>
    Public Sub OpenPanel(ByVal IType As Short)
        If Panel2.Controls.Count > 0 Then Panel2.Controls(0).Dispose()
        Panel2.Controls.Clear()
        Select Case IType
            Case MenuItem.MenuItemType.DownLoadData
                ' The download and meter-setting controls receive the current SUserID when they
                ' are built, so LoadUserSetting must set that value before a panel is opened.
                Dim uc As New UC_DownLoad(My.Settings.Default.SUserID)
                uc.Width = Panel2.Width : uc.Height = Panel2.Height : Panel2.Controls.Add(uc)
                P_Panel = MenuItem.MenuItemType.DownLoadData
            Case MenuItem.MenuItemType.BGDataList
                Dim uc As New BGDataList
                uc.Width = Panel2.Width : uc.Height = Panel2.Height : Panel2.Controls.Add(uc)
                P_Panel = MenuItem.MenuItemType.BGDataList
            Case MenuItem.MenuItemType.BGChar
                Dim uc As New BGChartScatter
                uc.Width = Panel2.Width : uc.Height = Panel2.Height : Panel2.Controls.Add(uc)
                P_Panel = MenuItem.MenuItemType.BGChar
            Case MenuItem.MenuItemType.BGReport
                Dim uc As New BGPrintReport
                uc.Width = Panel2.Width : uc.Height = Panel2.Height : Panel2.Controls.Add(uc)
                P_Panel = MenuItem.MenuItemType.BGReport
            Case MenuItem.MenuItemType.BPDataList
                Dim uc As New BPDataList
                uc.Width = Panel2.Width : uc.Height = Panel2.Height : Panel2.Controls.Add(uc)
                P_Panel = MenuItem.MenuItemType.BPDataList
            Case MenuItem.MenuItemType.BPChar
                Dim uc As New BPChartScatter
                uc.Width = Panel2.Width : uc.Height = Panel2.Height : Panel2.Controls.Add(uc)
                P_Panel = MenuItem.MenuItemType.BPChar
            Case MenuItem.MenuItemType.BPReport
                Dim uc As New BPPrintReport
                uc.Width = Panel2.Width : uc.Height = Panel2.Height : Panel2.Controls.Add(uc)
                P_Panel = MenuItem.MenuItemType.BPReport
            Case MenuItem.MenuItemType.SetMeter
                Dim uc As New UC_MeterSet(My.Settings.Default.SUserID)
                uc.Width = Panel2.Width : uc.Height = Panel2.Height : Panel2.Controls.Add(uc)
                P_Panel = MenuItem.MenuItemType.SetMeter
            Case MenuItem.MenuItemType.SetSoftware
                Dim uc As New SoftwareSet
                uc.Width = Panel2.Width : uc.Height = Panel2.Height : Panel2.Controls.Add(uc)
                P_Panel = MenuItem.MenuItemType.SetSoftware
            Case MenuItem.MenuItemType.SetUserProfile
                Dim uc As New UserProfile
                uc.Width = Panel2.Width : uc.Height = Panel2.Height : Panel2.Controls.Add(uc)
                P_Panel = MenuItem.MenuItemType.SetUserProfile
            Case MenuItem.MenuItemType.ThermoDataList
                Dim uc As New ThermoDataList
                uc.Width = Panel2.Width : uc.Height = Panel2.Height : Panel2.Controls.Add(uc)
                P_Panel = MenuItem.MenuItemType.ThermoDataList
            Case MenuItem.MenuItemType.ThermoChart
                Dim uc As New ThermoChartScatter
                uc.Width = Panel2.Width : uc.Height = Panel2.Height : Panel2.Controls.Add(uc)
                P_Panel = MenuItem.MenuItemType.ThermoChart
            Case MenuItem.MenuItemType.ThermoReport
                Dim uc As New ThermoPrintReport
                uc.Width = Panel2.Width : uc.Height = Panel2.Height : Panel2.Controls.Add(uc)
                P_Panel = MenuItem.MenuItemType.ThermoReport
        End Select
        Panel2.Focus()
    End Sub

    ''' <summary>
    ''' Hit-tests fixed form coordinates: x from 31 to 241 inclusive, and stacked y bands with an
    ''' inclusive lower and exclusive upper bound, such as PB1 158–256 and PB2 257–355. For example,
    ''' y = 257 falls in PB2, not PB1.
    ''' </summary>
    Private Function ifInPB(ByVal conName As String, ByVal x As Integer, ByVal y As Integer) As Boolean
        If x <= 241 AndAlso x >= 31 Then
            Select Case conName
                Case "PB1"
                    If y >= 158 AndAlso y < 257 Then
                        Return True
                    End If
                Case "PB2"
                    If y < 257 OrElse y >= 356 Then Return False
                    Return True
                Case "PB3"
                    If y < 356 OrElse y >= 456 Then Return False
                    Return True
                Case "PB4"
                    If y < 456 OrElse y >= 555 Then Return False
                    Return True
                Case "PB5"
                    If y < 555 OrElse y >= 655 Then Return False
                    Return True
                Case Else
                    Return False
            End Select
            Return False
        Else
            Return False
        End If
    End Function
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub MainForm_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Location = New Point(0, 0)
    End Sub

    Private Sub PB_Min_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PB_Min.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' The close and minimize buttons share one image cycle: hover shows the Select image, pressing
    ''' shows Enter, releasing goes back to Select, and leaving restores the plain image.
    ''' </summary>
    Private Sub PB_Close_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Close.MouseEnter
        PB_Close.Image = My.Resources.Button_Close_Select
    End Sub
    Private Sub PB_Close_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Close.MouseDown
        PB_Close.Image = My.Resources.Button_Close_Enter
    End Sub
    Private Sub PB_Close_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Close.MouseUp
        PB_Close.Image = My.Resources.Button_Close_Select
    End Sub
    Private Sub PB_Close_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Close.MouseLeave
        PB_Close.Image = My.Resources.Button_Close
    End Sub
    Private Sub PB_Close_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Close.Click
        Me.Close()
    End Sub

    Private Sub PB_Min_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Min.MouseEnter
        PB_Min.Image = My.Resources.Button_Min_Select
    End Sub
    Private Sub PB_Min_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Min.MouseDown
        PB_Min.Image = My.Resources.Button_Min_Enter
    End Sub
    Private Sub PB_Min_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PB_Min.MouseUp
        PB_Min.Image = My.Resources.Button_Min_Select
    End Sub
    Private Sub PB_Min_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PB_Min.MouseLeave
        PB_Min.Image = My.Resources.Button_Min
    End Sub
    Private Sub PB_Min_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' The user limit is checked before the dialog opens; at MAX_User or more, only a localized
    ''' message is shown.
    ''' </summary>
    Private Sub Label2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.Click
        If PublicFunction.getUserCount() < PublicFunction.MAX_User Then
            Dim f As New AddNewUser(AddNewUser.FType.AddNewUser)
            f.ShowDialog()
            f.Dispose()
        Else
            MsgBox(rm.GetString("Msg_CantAddNew"), MsgBoxStyle.OkOnly, APP_Title)
        End If
    End Sub

    Private Sub Label2_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.MouseEnter
        Label2.ForeColor = Color.Khaki
    End Sub
    Private Sub Label2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label2.MouseLeave
        Label2.ForeColor = Color.BlanchedAlmond
    End Sub

    ''' <summary>
    ''' The dialog is disposed right after it closes because ShowDialog does not dispose the form
    ''' itself.
    ''' </summary>
    Private Sub Label3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label3.Click
        Dim f As New DeleteUser
        f.ShowDialog()
        f.Dispose()
    End Sub


    ''' <summary>
    ''' isele indexes the Tag array from REflashUserName. The matching profile row becomes
    ''' dr_Now_UserProfile, and its units, language, slot times and meter user number are copied
    ''' into settings and saved. If no row matches, only SUserID changes.
    ''' </summary>
    Private Sub LoadUserSetting(ByVal isele As Integer)
        Dim aUserID As String() = CType(CBox_UserName.Tag, String())
        My.Settings.Default.SUserID = aUserID(isele)

        For Each dr As DataRow In PublicFunction.dt_ALL_UserProfile.Rows
            If dr.Item("UserID").ToString = My.Settings.Default.SUserID Then
                dr_Now_UserProfile = dr
                ' Each column goes through ToString before CInt, so the stored text must be
                ' numeric.
                My.Settings.Default.SLang = CInt(dr.Item("LanguageNo").ToString)
                My.Settings.Default.SHeightUnit = CInt(dr.Item("HeightUnit").ToString)
                My.Settings.Default.SWeightUnit = CInt(dr.Item("WeightUnit").ToString)
                My.Settings.Default.GlucoseUnit = CInt(dr.Item("GlucoseUnit").ToString)
                My.Settings.Default.KetoneUnit = CInt(dr.Item("KetoneUnit").ToString)
                My.Settings.Default.CHOLUnit = CInt(dr.Item("CHOLUnit").ToString)
                My.Settings.Default.UAUnit = CInt(dr.Item("UAUnit").ToString)
                My.Settings.Default.LactateUnit = CInt(dr.Item("LactateUnit").ToString)
                My.Settings.Default.HbUnit = CInt(dr.Item("HbUnit").ToString)
                My.Settings.Default.HCTUnit = CInt(dr.Item("HCTUnit").ToString)
                My.Settings.Default.SBPUnit = CInt(dr.Item("BPUnit").ToString)
                My.Settings.Default.SThermoUnit = CInt(dr.Item("IRTUnit").ToString)
                My.Settings.Default.SUserNo = CInt(dr.Item("MeterUserNo").ToString)

                My.Settings.Default.SlotTime1 = dr.Item("SlotTime1").ToString
                My.Settings.Default.SlotTime2 = dr.Item("SlotTime2").ToString
                My.Settings.Default.SlotTime3 = dr.Item("SlotTime3").ToString
                My.Settings.Default.SlotTime4 = dr.Item("SlotTime4").ToString
                My.Settings.Default.SlotTime5 = dr.Item("SlotTime5").ToString
                My.Settings.Default.SlotTime6 = dr.Item("SlotTime6").ToString
                My.Settings.Default.SlotTime7 = dr.Item("SlotTime7").ToString

                ' The per-user date format is copied only when the database version is 108 or
                ' higher, the same limit used in MainForm_Load.
                If CInt(dt_SoftSetting.Rows(0).Item("DBVersion")) >= 108 Then
                    My.Settings.Default.DateFormat = CInt(dr.Item("Date_Format").ToString())
                End If


                My.Settings.Default.Save()
                Exit For
            End If
        Next

        ' Applied after the profile copy so the menu takes the new user's language.
        setLocalResource(My.Settings.Default.SLang.ToString)

        If Panel2.Controls.Count > 0 Then Panel2.Controls(0).Dispose()
        Panel2.Controls.Clear()
        ' Clears the content area for the newly selected user; REflashCombo then reopens the saved
        ' panel, while a change made in the combo leaves the area empty.
        OpenPanel(0)
        ' Forces a repaint so the new captions and fonts appear at once.
        Me.Refresh()
    End Sub

    Private Sub Label3_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label3.MouseEnter
        Label3.ForeColor = Color.Khaki
    End Sub
    Private Sub Label3_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label3.MouseLeave
        Label3.ForeColor = Color.BlanchedAlmond
    End Sub

    ''' <summary>
    ''' Clips the window to a rectangle with rounded corners of 37 px diameter. The four arcs go
    ''' clockwise from the top-left corner, and CloseAllFigures joins them with straight edges. The
    ''' region uses the size at call time, so it does not follow a later resize.
    ''' </summary>
    Private Sub adjustForm()
        Dim myGP As New GraphicsPath()
        Dim _left As Single = 0 : Dim _top As Single = 0 : Dim _right As Single = Me.Size.Width : Dim _bottom As Single = Me.Size.Height
        Dim _width As Single = 37 : Dim _height As Single = 37 '圓角直徑
        myGP.AddArc(_left, _top, _width, _height, 180, 90) '左上
        myGP.AddArc(_right - _width, _top, _width, _height, 270, 90) '右上
        myGP.AddArc(_right - _width, _bottom - _height, _width, _height, 0, 90) '右下
        myGP.AddArc(_left, _bottom - _height, _width, _height, 90, 90) '左下
        myGP.CloseAllFigures()
        Me.Region = New Region(myGP) '套用圓角遮罩
        myGP.Dispose() '釋放資源
    End Sub

    Private Sub MainForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        '當滑鼠左鍵按下時，取得滑鼠和表單的相對位置
        mouse_offset = New Point(-e.X, -e.Y)
    End Sub

    ''' <summary>
    ''' This event fires only on a user's choice in the combo, not on selection set in code, so the
    ''' chosen user's settings and language are applied here.
    ''' </summary>
    Private Sub CBox_UserName_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBox_UserName.SelectionChangeCommitted
        LoadUserSetting(CBox_UserName.SelectedIndex)
    End Sub
End Class
