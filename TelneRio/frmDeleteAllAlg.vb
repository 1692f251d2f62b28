''' <summary>
''' A confirmation dialog that warns that every algorithm in the charger is about to be deleted, and
''' lets the user confirm or cancel. On load, it puts explanatory tooltips on the form and its
''' controls and shows the system warning icon. Both buttons set DialogResult, apply the "don't show
''' again" checkbox and close the form. The ignore flag is a Shared field, so it is shared by every
''' instance of the dialog for the rest of the process and can only move from False to True here.
''' </summary>
Public Class frmDeleteAllAlg

#Region "Class Variables"

    ''' <summary>
    ''' Shared, so a value set through IsIgnore on one dialog instance is what any later instance
    ''' reads; only SetIgnoreState in this class changes it, and only to True.
    ''' </summary>
    Private Shared m_bIgnore As Boolean = False

#End Region

#Region "Public Methods and Properties"

    Public Property IsIgnore() As Boolean
        Get
            Return m_bIgnore
        End Get
        Set(ByVal value As Boolean)
            m_bIgnore = value
        End Set
    End Property

#End Region

#Region "Private Functions"
    Private Sub frmDeleteAllAlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SetInformationText()

    End Sub

    ''' <summary>
    ''' The same warning text is attached to both the form and the rich-text box, so hovering over
    ''' either one shows it.
    ''' </summary>
    Private Sub SetInformationText()

        Dim strInfo As String
        Dim lineFeed As String = vbCrLf

        strInfo = "All of the algorithms in the charger are about to be deleted." _
                & lineFeed _
                & "The charger will then be incapable of charging any batteries until" _
                & lineFeed _
                & "algorithms files are uploaded from a laptop or personal computer."

        Dim tooltipFormWarn As New System.Windows.Forms.ToolTip
        tooltipFormWarn.SetToolTip(Me, strInfo)

        Dim tooltipRTextExplain As New System.Windows.Forms.ToolTip
        tooltipRTextExplain.SetToolTip(rtextConfirm, strInfo)

        Dim tooltipYes As New System.Windows.Forms.ToolTip
        tooltipYes.SetToolTip(btnYes, "All algorithms will be deleted from the charger.")

        Dim tooltipNo As New System.Windows.Forms.ToolTip
        tooltipNo.SetToolTip(btnNo, "Cancel this operation and leave algorithm(s) in the charger.")

        Dim tooltipChkBx As New System.Windows.Forms.ToolTip
        tooltipChkBx.SetToolTip(chkIgnore, "Set checkbox to prevent this dialog appearing again this session.")

        ' Builds an icon at the warning icon's own width and height, then converts it to a bitmap
        ' because the PictureBox takes an Image.
        Dim infoWarn As New System.Drawing.Icon(System.Drawing.SystemIcons.Warning, _
                                                System.Drawing.SystemIcons.Warning.Width, _
                                                System.Drawing.SystemIcons.Warning.Height)

        pictWarn.Image = infoWarn.ToBitmap
        pictWarn.BackColor = System.Drawing.Color.Black

    End Sub

    ''' <summary>
    ''' An unchecked box leaves the flag as it is, so a True set earlier is never cleared here.
    ''' </summary>
    Private Sub SetIgnoreState()
        If chkIgnore.Checked Then
            IsIgnore = True
        End If
    End Sub

#End Region

#Region "Control Event Procedures"
    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYes.Click

        Me.DialogResult = Windows.Forms.DialogResult.Yes
        ' The checkbox is honoured whether the user confirms or cancels.
        SetIgnoreState()
        Me.Close()

    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNo.Click

        Me.DialogResult = Windows.Forms.DialogResult.No
        SetIgnoreState()
        Me.Close()

    End Sub

#End Region

End Class
