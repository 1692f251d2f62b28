Imports TorvaNo.Communications

''' <summary>
''' Window showing the charger's four indicator lamps, 100 %, 80 %, AC and fault, as the charger
''' drives them. MainDialog reports each new setting through its NewChargerStatusValues event; a lamp
''' set to flash is switched on and off by timerFlash. The arrays below all keep the lamp order
''' 100 %, 80 %, AC, fault.
''' </summary>
Public Class LEDIndicators

    Private m_dlgMain As MainDialog = Nothing

    Private m_lamps() As PictureBox = Nothing
    Private m_imgOn() As Bitmap = Nothing
    Private m_imgOff() As Bitmap = Nothing
    ''' <summary>
    ''' All lamps are off until MainDialog reports otherwise.
    ''' </summary>
    Private m_actions() As QuiqCharger.LightActionSelection = { _
        QuiqCharger.LightActionSelection.LightOff, QuiqCharger.LightActionSelection.LightOff, _
        QuiqCharger.LightActionSelection.LightOff, QuiqCharger.LightActionSelection.LightOff}
    ''' <summary>
    ''' Whether flashing lamps are in their lit half; timerFlash toggles it.
    ''' </summary>
    Private m_bFlashOn As Boolean = False

    Public Sub New(ByVal dlgMain As MainDialog)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        m_dlgMain = dlgMain
    End Sub

    ''' <summary>
    ''' 100 % and AC are green lamps, 80 % is yellow and fault is red.
    ''' </summary>
    Private Sub LEDIndicators_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_lamps = New PictureBox() {picPerc100, picPerc80, picAC, picFault}
        m_imgOn = New Bitmap() {My.Resources.green_on, My.Resources.yellow_on, My.Resources.green_on, My.Resources.red_on}
        m_imgOff = New Bitmap() {My.Resources.green_off, My.Resources.yellow_off, My.Resources.green_off, My.Resources.red_off}
        ShowLamps()

        AddHandler m_dlgMain.NewChargerStatusValues, AddressOf m_dlgMain_NewChargerStatusValues
        timerFlash.Start()
    End Sub

    Private Sub LEDIndicators_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler m_dlgMain.NewChargerStatusValues, AddressOf m_dlgMain_NewChargerStatusValues
        timerFlash.Stop()
    End Sub

    ''' <summary>
    ''' MainDialog runs its handlers on the thread that raises the event; from any other thread the
    ''' values are passed on to the UI thread.
    ''' </summary>
    Private Sub m_dlgMain_NewChargerStatusValues(ByVal actionPerc100 As QuiqCharger.LightActionSelection, _
                                                 ByVal actionPerc80 As QuiqCharger.LightActionSelection, _
                                                 ByVal actionAC As QuiqCharger.LightActionSelection, _
                                                 ByVal actionFault As QuiqCharger.LightActionSelection)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New MainDialog.NewChargerStatusValuesEventHandler(AddressOf m_dlgMain_NewChargerStatusValues), _
                           actionPerc100, actionPerc80, actionAC, actionFault)
        Else
            m_actions = New QuiqCharger.LightActionSelection() {actionPerc100, actionPerc80, actionAC, actionFault}
            ShowLamps()
        End If
    End Sub

    Private Sub timerFlash_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timerFlash.Tick
        m_bFlashOn = Not m_bFlashOn
        ShowLamps()
    End Sub

    ''' <summary>
    ''' A lamp is lit when it is on, or when it flashes and the flash is in its lit half.
    ''' </summary>
    Private Sub ShowLamps()
        For n As Integer = 0 To m_lamps.Length - 1
            Dim bLit As Boolean = (m_actions(n) = QuiqCharger.LightActionSelection.LightOn) OrElse _
                                  (m_actions(n) = QuiqCharger.LightActionSelection.LightFlash AndAlso m_bFlashOn)
            If bLit Then
                m_lamps(n).Image = m_imgOn(n)
            Else
                m_lamps(n).Image = m_imgOff(n)
            End If
        Next
    End Sub

End Class
