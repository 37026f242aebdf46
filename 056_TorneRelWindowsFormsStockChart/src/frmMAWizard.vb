' Sets up a form for choosing up to five moving-average types. The constructor assigns Panel1 to
' pnlClient. On load, the form is made non-resizable and five combo boxes get the same eight type
' names. Each box starts on Simple.
Imports TorneRel.Libraries.TechnicalAnalysis.Technical

Public Class frmMAWizard

  Public Sub New()

    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    Me.pnlClient = Me.Panel1

  End Sub

  ''' <summary>
  ''' userResizable is cleared before the lists are filled, so the size is fixed before the combo
  ''' boxes are populated.
  ''' </summary>
  Private Sub frmMAWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    Me.userResizable = False
    LoadMovingAverageType()
  End Sub

  ''' <summary>
  ''' Each list holds the enum names as strings from ToString, so SelectedItem returns a string such
  ''' as "Simple", not an MATypes value.
  ''' </summary>
  Private Sub LoadMovingAverageType()
    With Me.cmbMAType1
      ' BeginUpdate and EndUpdate hold back repainting while the eight items are added, so the box
      ' redraws once.
      .BeginUpdate()
      ' Clearing first means a second call replaces the entries instead of adding them again.
      .Items.Clear()
      .Items.Add(MATypes.Simple.ToString)
      .Items.Add(MATypes.Weighted.ToString)
      .Items.Add(MATypes.EnvelopeHigherOneHundredthousands.ToString)
      .Items.Add(MATypes.EnvelopeHigherTenthousands.ToString)
      .Items.Add(MATypes.EnvelopeHigherThousands.ToString)
      .Items.Add(MATypes.EnvelopeLowerOneHundredthousands.ToString)
      .Items.Add(MATypes.EnvelopeLowerTenthousands.ToString)
      .Items.Add(MATypes.EnvelopeLowerThousands.ToString)
      ' Index 0 is Simple, the first item added, so every box has a selection after loading.
      .SelectedIndex = 0
      .EndUpdate()
    End With

    ' The items go in the same order as in cmbMAType1, so a given index means the same type in
    ' every box.
    With Me.cmbMAType2
      .BeginUpdate()
      .Items.Clear()
      .Items.Add(MATypes.Simple.ToString)
      .Items.Add(MATypes.Weighted.ToString)
      .Items.Add(MATypes.EnvelopeHigherOneHundredthousands.ToString)
      .Items.Add(MATypes.EnvelopeHigherTenthousands.ToString)
      .Items.Add(MATypes.EnvelopeHigherThousands.ToString)
      .Items.Add(MATypes.EnvelopeLowerOneHundredthousands.ToString)
      .Items.Add(MATypes.EnvelopeLowerTenthousands.ToString)
      .Items.Add(MATypes.EnvelopeLowerThousands.ToString)
      .SelectedIndex = 0
      .EndUpdate()
    End With

    With Me.cmbMAType3
      .BeginUpdate()
      .Items.Clear()
      .Items.Add(MATypes.Simple.ToString)
      .Items.Add(MATypes.Weighted.ToString)
      .Items.Add(MATypes.EnvelopeHigherOneHundredthousands.ToString)
      .Items.Add(MATypes.EnvelopeHigherTenthousands.ToString)
      .Items.Add(MATypes.EnvelopeHigherThousands.ToString)
      .Items.Add(MATypes.EnvelopeLowerOneHundredthousands.ToString)
      .Items.Add(MATypes.EnvelopeLowerTenthousands.ToString)
      .Items.Add(MATypes.EnvelopeLowerThousands.ToString)
      .SelectedIndex = 0
      .EndUpdate()
    End With

    With Me.cmbMAType4
      .BeginUpdate()
      .Items.Clear()
      .Items.Add(MATypes.Simple.ToString)
      .Items.Add(MATypes.Weighted.ToString)
      .Items.Add(MATypes.EnvelopeHigherOneHundredthousands.ToString)
      .Items.Add(MATypes.EnvelopeHigherTenthousands.ToString)
      .Items.Add(MATypes.EnvelopeHigherThousands.ToString)
      .Items.Add(MATypes.EnvelopeLowerOneHundredthousands.ToString)
      .Items.Add(MATypes.EnvelopeLowerTenthousands.ToString)
      .Items.Add(MATypes.EnvelopeLowerThousands.ToString)
      .SelectedIndex = 0
      .EndUpdate()
    End With

    ' The fifth box repeats the same list and starts on Simple, like the other four.
    With Me.cmbMAType5
      .BeginUpdate()
      .Items.Clear()
      .Items.Add(MATypes.Simple.ToString)
      .Items.Add(MATypes.Weighted.ToString)
      .Items.Add(MATypes.EnvelopeHigherOneHundredthousands.ToString)
      .Items.Add(MATypes.EnvelopeHigherTenthousands.ToString)
      .Items.Add(MATypes.EnvelopeHigherThousands.ToString)
      .Items.Add(MATypes.EnvelopeLowerOneHundredthousands.ToString)
      .Items.Add(MATypes.EnvelopeLowerTenthousands.ToString)
      .Items.Add(MATypes.EnvelopeLowerThousands.ToString)
      .SelectedIndex = 0
      .EndUpdate()
    End With
  End Sub

  Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

  End Sub
End Class
