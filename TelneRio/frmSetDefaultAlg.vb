' Shows a dialog that asks the user to pick a default algorithm, in one of two modes chosen by the
' constructor's bUploadingFiles flag: uploading algorithms, or deleting the current default. The
' constructor builds the candidate names from a charger ListBox. The Load handler then puts those
' names into the ListView, preselects the first row and writes mode-specific text and tooltips.
' OK, Enter or a double-click stores the chosen name in SelectedAlgorithm, and OK or Cancel sets
' DialogResult and copies the "ignore" checkbox into shared flags before closing, so the caller
' reads those properties afterwards.
Imports System.ComponentModel

Public Class frmSetDefaultAlg
    ''' <summary>
    ''' Shared, so once set it stays set for every later instance of this form in the process, even
    ''' though the property that exposes it is an instance property.
    ''' </summary>
    Private Shared m_bIgnoreDuringUpload As Boolean = False
    Private Shared m_bIgnoreForDefDel As Boolean = False
    ''' <summary>
    ''' Candidate names shown in the ListView; FillAlgorithmList appends to this list and never
    ''' clears it.
    ''' </summary>
    Private m_remainingAlgorithms As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Stays empty on Cancel, or when OK is pressed while no row is selected.
    ''' </summary>
    Private m_selectedAlgorithm As String = ""
    Private m_bUploadingFiles As Boolean = False
    ''' <summary>
    ''' Index of the subitem that holds the algorithm name in each ListView row.
    ''' </summary>
    Private Const FILENAME_COLUMN As Integer = 0

    ''' <summary>
    ''' Boolean value representing whether or not to ingore
    '''  during uploading of algorithms to the charger.
    ''' </summary>
    ''' <returns></returns>
    Public Property IsIgnoreDuringUpload() As Boolean
        Get
            Return m_bIgnoreDuringUpload
        End Get
        Set(ByVal value As Boolean)
            m_bIgnoreDuringUpload = value
        End Set
    End Property

    ''' <summary>
    ''' Boolean value representing whether or not to ingore (i.e. don't 
    '''  display) this form when the currently selected default algorithm
    '''  is being deleted.
    ''' </summary>
    ''' <returns></returns>
    Public Property IsIgnoreForDefDel() As Boolean
        Get
            Return m_bIgnoreForDefDel
        End Get
        Set(ByVal value As Boolean)
            m_bIgnoreForDefDel = value
        End Set
    End Property

    Public Property RemainingAlgorithms() As List(Of String)
        Get
            Return m_remainingAlgorithms
        End Get
        Set(ByVal value As List(Of String))
            m_remainingAlgorithms = value
        End Set
    End Property

    Public Property SelectedAlgorithm() As String
        Get
            Return m_selectedAlgorithm
        End Get
        Set(ByVal value As String)
            m_selectedAlgorithm = value
        End Set
    End Property

    Public Property IsUploadingFiles() As Boolean
        Get
            Return m_bUploadingFiles
        End Get
        Set(ByVal value As Boolean)
            m_bUploadingFiles = value
        End Set
    End Property
    ''' <summary>
    ''' Initialization routine giving it the listbox.
    ''' </summary>
    ''' <param name="listCharger"></param>
    ''' <param name="bUploadingFiles"></param>
    Sub New(ByVal listCharger As ListBox, ByVal bUploadingFiles As Boolean)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_bUploadingFiles = bUploadingFiles
        ' Must follow the assignment above, because FillAlgorithmList reads IsUploadingFiles to
        ' choose which items to keep; called earlier it would always see False and use delete
        ' mode.
        Call FillAlgorithmList(listCharger)
    End Sub

    Private Sub frmSetDefaultAlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call PopulateListBox()
        Call listViewAlgs.Refresh()
        Call SetInformationText()
    End Sub

    ''' <summary>
    ''' Fills the list of algorithm names with all of the algorithms.
    ''' </summary>
    Public Sub FillAlgorithmList(ByVal listCharger As ListBox)
        ' Upload mode keeps the selected charger items, the ones being uploaded, and delete mode
        ' keeps the unselected ones, which remain. Example: items A, B, C with only B selected
        ' give [B] when uploading and [A, C] when deleting.
        Dim bCriterion As Boolean = True

        If Me.IsUploadingFiles Then
            bCriterion = True
        Else
            bCriterion = False
        End If

        ' Every item and every selected item is read as a String, so a ListBox holding other
        ' object types would fail the conversion here.
        For Each strItem As String In listCharger.Items
            Dim bSelected As Boolean = False
            For Each strSelected As String In listCharger.SelectedItems
                If strSelected = strItem Then
                    bSelected = True
                    Exit For
                End If
            Next
            If bSelected = bCriterion Then
                ' Appended without a duplicate check, so calling this twice lists each name twice.
                m_remainingAlgorithms.Add(strItem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the m_bIgnoreForDefDel and m_bIgnoreDuringUpload 
    '''  variables according to the user input for each respective
    '''  case (i.e. during algorithm upload, or algorithm delete of
    '''  the default algorithm).
    ''' </summary>
    Private Sub SetIgnoreState()
        ' Flags are only ever set to True; an unchecked box leaves an earlier True in place for
        ' the rest of the session.
        If (Me.IsUploadingFiles = True) AndAlso (chkIgnore.Checked = True) Then
            Me.IsIgnoreDuringUpload = True
        ElseIf (Me.IsUploadingFiles = False) AndAlso (chkIgnore.Checked = True) Then
            Me.IsIgnoreForDefDel = True
        End If
    End Sub

    ''' <summary>
    ''' Label text displaying the intended action for the user 
    '''  depending on whether this form was called during the uploading
    '''  of algorithms or during the deletion of the default algorithm set
    '''  on the charger.
    ''' </summary>
    Private Sub SetInformationText()
        Dim infoNewLine As String = vbNewLine
        Dim toolTipText1 As String = ""
        Dim toolTipText2 As String = "Press the Up arrow to set the default algorithm" & _
                                           infoNewLine & _
                                           "as selected in the listbox above."
        Dim toolTipText3 As String = ""
        Dim toolTipText4 As String = ""

        ' Only delete mode assigns an image below, so in upload mode the picture box shows just
        ' this black background.
        pictWarn.BackColor = Color.Black

        If Me.IsUploadingFiles = True Then
            Me.Text = "Uploading Algorithms"
            lblNote.Text = "Uploading algorithms to a charger that" & _
                            infoNewLine & _
                            "has no algorithms."

            lblNote.Left = 15

            toolTipText1 = "There is currently no default algorithm set on the charger." & _
                        infoNewLine & _
                        "You must select a default algorithm from the list of algorithms about to be " & _
                        infoNewLine & _
                        "uploaded onto the charger.  Once the algorithms have been uploaded, the " & _
                        infoNewLine & _
                        "selected algorithm will become the default algorithm for the charger."

            toolTipText3 = "Press Cancel to halt the operation from uploading any algorithms"

            toolTipText4 = "Select the algorithm to be set to the charger's default" & _
                            infoNewLine & _
                            "from the list of algorithms being uploaded."
        Else
            ' Builds an Icon at the system warning icon's own size and converts it to a bitmap,
            ' because a PictureBox's Image takes an Image, not an Icon.
            Dim wrn As New Icon(SystemIcons.Warning, SystemIcons.Warning.Width, SystemIcons.Warning.Height)
            pictWarn.Image = wrn.ToBitmap()

            lblNote.Text = "You are deleting" & _
                        infoNewLine & _
                        "the default algorithm."

            lblNote.Left = 75

            toolTipText1 = "The default algorithm is among the algorithms being " & _
                            infoNewLine & _
                            "deleted from the charger.  One of the remaining " & _
                            infoNewLine & _
                            "algorithms on the charger should be selected as the " & _
                            infoNewLine & _
                            "new default algorithm before proceeding.  Select " & _
                            infoNewLine & _
                            "a default algorithm from the list below and press the OK button to " & _
                            infoNewLine & _
                            "proceed with algorithm deletion, or press the Cancel " & _
                            infoNewLine & _
                            "button to stop deletion of any algorithms."

            toolTipText3 = "Press Cancel to halt the operation from deleting any algorithms" & _
                            infoNewLine & _
                            "and leave the algorithm settings on the charger as they are."

            toolTipText4 = "Select the algorithm to be set to the charger's default" & _
                        infoNewLine & _
                        "from the list of algorithms that will remain on the charger."
        End If

        ' Each control gets its own ToolTip object. The form, note label, picture and
        ' lblDefAlgText all show the mode's main explanation, and OK and its label share the
        ' Up-arrow hint.
        Dim toolTip As New ToolTip()
        toolTip.SetToolTip(Me, toolTipText1)

        Dim toolTip1 As New ToolTip()
        toolTip1.SetToolTip(lblNote, toolTipText1)

        Dim toolTip7 As New ToolTip()
        toolTip7.SetToolTip(pictWarn, toolTipText1)

        Dim toolTip6 As New ToolTip()
        toolTip6.SetToolTip(lblDefAlgText, toolTipText1)

        Dim toolTip5 As New ToolTip()
        toolTip5.SetToolTip(btnOK, toolTipText2)

        Dim toolTip4 As New ToolTip()
        toolTip4.SetToolTip(lblOK, toolTipText2)

        Dim toolTip2 As New ToolTip()
        toolTip2.SetToolTip(btnCancel, toolTipText3)

        Dim toolTip8 As New ToolTip()
        toolTip8.SetToolTip(listViewAlgs, toolTipText4)

        Dim toolTip3 As New ToolTip()
        toolTip3.SetToolTip(chkIgnore, "Set checkbox to prevent this dialog appearing again this session.")
    End Sub

    ''' <summary>
    ''' Fill listbox with algorithm names.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopulateListBox()
        ' Placeholder only; each loop pass replaces it with a new row.
        Dim item As New ListViewItem("")
        Dim bFirst As Boolean = True

        For Each algItem As String In RemainingAlgorithms
            ' The bound 2 gives three elements, indices 0 to 2: the name, then two columns fixed
            ' at "0".
            Dim itemRowData(2) As String
            itemRowData(FILENAME_COLUMN) = algItem
            itemRowData(1) = "0"
            itemRowData(2) = "0"
            item = New System.Windows.Forms.ListViewItem(itemRowData, -1, System.Drawing.Color.Empty, System.Drawing.Color.Empty, Nothing)
            ' The first row is preselected, so pressing OK without clicking picks the first
            ' algorithm; with an empty list nothing is selected and SelectedAlgorithm stays empty.
            If bFirst Then
                bFirst = False
                item.Selected = True
            End If
            Me.listViewAlgs.Items.Add(item)
        Next
    End Sub

    Private Sub listViewAlgs_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles listViewAlgs.KeyUp
        ' Enter goes straight to the OK handler without the selection check that the double-click
        ' handler makes, so Enter with no row selected still closes with OK.
        If e.KeyCode = Keys.Enter Then
            Call btnOK_Click(sender, e)
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Process the list of selected indices and compare to current checked indices. 
        Dim indexCollection As ListView.SelectedIndexCollection = Me.listViewAlgs.SelectedIndices

        If indexCollection.Count > 0 Then
            ' If several rows are selected, only the first selected index is used.
            Dim selectedItem As ListViewItem = Me.listViewAlgs.Items(indexCollection.Item(0))
            Me.SelectedAlgorithm = selectedItem.SubItems(FILENAME_COLUMN).Text
        End If

        ' DialogResult is set before SetIgnoreState and Close, so the caller sees OK together with
        ' the updated ignore flags.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Call Me.SetIgnoreState()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel also records the checkbox, so choosing to ignore takes effect whichever button
        ' closes the dialog.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Call Me.SetIgnoreState()
        Me.Close()
    End Sub

    Private Sub listViewAlgs_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles listViewAlgs.DoubleClick
        Dim indexCollection As ListView.SelectedIndexCollection = Me.listViewAlgs.SelectedIndices
        ' A double-click only accepts when a row is actually selected; otherwise the dialog stays
        ' open.
        If indexCollection.Count > 0 Then
            Call btnOK_Click(sender, e)
        End If
    End Sub

    Private Sub listViewAlgs_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles listViewAlgs.ItemSelectionChanged
        ' FORCE LIST VIEW TO REDRAW ALL ITEMS.
        If Me.listViewAlgs.Items.Count > 0 Then Me.listViewAlgs.RedrawItems(0, Me.listViewAlgs.Items.Count - 1, False)
    End Sub
End Class
