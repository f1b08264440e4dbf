' A tool strip that lets the user pick how many magnetic strips there are, from 0 to 6, and which
' strip is the starting one. The constructor loads label and tooltip text from ResourceManager,
' fills the count combo and resets both combos through Clear. Any change to the count selection
' rebuilds the start combo with the entries "1" up to the chosen count, and keeps the previous
' start index where it still fits. The two properties read and write the combos' selected indexes
' within their valid ranges.
Option Compare Text

Imports System.ComponentModel

Public Class ToolStripMarkerMagnetic
    Inherits ToolStrip

    ''' <summary>
    ''' The item at each index is that index as text, so the count combo's selected index equals the
    ''' number of strips.
    ''' </summary>
    Private TRACK_MAGNETIC_COUNT_RANGE() As String = {"0", "1", "2", "3", "4", "5", "6"}
    Private TRACK_MAGNETIC_COUNT_DEFAULT As String = TRACK_MAGNETIC_COUNT_RANGE(0)

    <Description("Nombre de bande magnétique."), _
    DefaultValue(GetType(Integer), "0")> _
    Public Property MarkerMagneticCount As Integer
        Get
            Return ToolStripComboBoxMagneticCount.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            ' Out-of-range values are clamped, so 9 becomes 6 and -2 becomes 0. A changed index
            ' then runs the SelectedIndexChanged handler, which rebuilds the start list.
            ToolStripComboBoxMagneticCount.SelectedIndex = Math.Max(0, Math.Min(ToolStripComboBoxMagneticCount.Items.Count - 1, value))
        End Set
    End Property
    Public Property MarkerMagneticStartIndex As Integer
        Get
            Return ToolStripComboBoxMagneticStart.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            ' The lower bound of -1 allows clearing the selection, and with an empty start list
            ' the upper bound Count-1 is also -1.
            ToolStripComboBoxMagneticStart.SelectedIndex = Math.Max(-1, Math.Min(ToolStripComboBoxMagneticStart.Items.Count - 1, value))
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.ToolStripLabelMagneticCount.Text = ResourceManager.GetText("map", "magnetic_strip_selection")
        Me.ToolStripComboBoxMagneticCount.ToolTipText = ResourceManager.GetText("map", "magnetic_strip_selection_tip")
        Me.ToolStripLabelMagneticStart.Text = ResourceManager.GetText("map", "magnetic_starting_strip_selection")
        Me.ToolStripComboBoxMagneticStart.ToolTipText = ResourceManager.GetText("map", "magnetic_starting_strip_selection_tip")

        ' --- construction du dropdown 
        Me.ToolStripComboBoxMagneticCount.Items.AddRange(TRACK_MAGNETIC_COUNT_RANGE)
        ' This must follow AddRange, because selecting the default "0" only works once that item
        ' is in the list.
        Me.Clear()
    End Sub
    Public Sub Clear()
        Me.ToolStripComboBoxMagneticCount.SelectedItem = TRACK_MAGNETIC_COUNT_DEFAULT
        Me.ToolStripComboBoxMagneticStart.SelectedIndex = -1
        Me.ToolStripComboBoxMagneticStart.Text = String.Empty
    End Sub

    Private Sub ToolStripComboBoxMagneticCount_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ToolStripComboBoxMagneticCount.SelectedIndexChanged
        Dim magneticItems() As String
        ReDim magneticItems(ToolStripComboBoxMagneticCount.Items.Count - 1)
        ToolStripComboBoxMagneticCount.Items.CopyTo(magneticItems, 0)
        ' enlève le premier element
        magneticItems = magneticItems.Skip(1).ToArray
        ' ne garde que le nombre de bande magnetique souhaité
        magneticItems = magneticItems.Take(ToolStripComboBoxMagneticCount.SelectedIndex).ToArray
        '
        ' controle du comboBox
        ' on garde la index sauvegardé qu'on restore en cas de changement dans les items 
        Dim idx As Integer = ToolStripComboBoxMagneticStart.SelectedIndex
        ToolStripComboBoxMagneticStart.Items.Clear()
        ToolStripComboBoxMagneticStart.Items.AddRange(magneticItems)
        If ToolStripComboBoxMagneticStart.Items.Count = 0 Then
            ToolStripComboBoxMagneticStart.Text = String.Empty
            ToolStripComboBoxMagneticStart.SelectedIndex = -1
        Else
            ' The saved index is clamped to the new list. For example, a count of 3 gives
            ' "1","2","3", so a saved 5 becomes 2 and a saved -1 becomes 0.
            ToolStripComboBoxMagneticStart.SelectedIndex = Math.Max(0, Math.Min(ToolStripComboBoxMagneticStart.Items.Count - 1, idx))
        End If
        ' With a single strip there is nothing to choose, so the start controls stay disabled.
        If ToolStripComboBoxMagneticStart.Items.Count > 1 Then
            ToolStripLabelMagneticStart.Enabled = True
            ToolStripComboBoxMagneticStart.Enabled = True
        Else
            ToolStripLabelMagneticStart.Enabled = False
            ToolStripComboBoxMagneticStart.Enabled = False
        End If

    End Sub
End Class
