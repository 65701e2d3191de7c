' A dialog that edits a sidebar frame definition in place. The constructor normalizes the frame
' bounds and fills the controls from the passed object. The OK handler writes the control values
' back into that same object before closing with OK. Cancel only closes, but the constructor's
' bound rewrite has already been applied.
Imports System.Globalization
Imports PublishingAssistant.Utilities.MathUtilities
Imports PublishingAssistant.Utilities.ParseUtilities
Imports PublishingAssistant.Utilities.UnitUtilities
Imports SIL.PublishingSolution

Namespace PublishingAssistant
Public Class FrmEditSidebarDefinition
    Public ReadOnly Property SbarDef As SBFrameProperties
        Get
            Return m_Sbdef
        End Get
    End Property

    Private ReadOnly m_Sbdef As SBFrameProperties

    ''' <summary>
    ''' Private, so it is only reached through Me.New, which runs designer setup and localization
    ''' first.
    ''' </summary>
    Private Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        NetLoc.ParatextLocalizer.Ctrl(Me)
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub New(sbDefinition As SBFrameProperties)
        Me.New()
        Icon = PaIcon

        m_Sbdef = sbDefinition
        Dim tbfw As String = AddDefaultUnitIfNecessary(m_Sbdef.SbfGeometricBounds(3), MeasuringUnits.MuPercent)

        Dim tbindent As String = AddDefaultUnitIfNecessary(m_Sbdef.SbfGeometricBounds(1), MeasuringUnits.MuPercent)
        ' A non-zero indent is folded into the width. For example, 120 mm with a 20 mm indent
        ' becomes an indent of "0 %" and a width of "100 mm".
        If Not PrettyDarnClose(ConvertStringValueToUnits(tbindent, MeasuringUnits.MuMillimeters, 100), 0) Then
            Dim width As Double = ConvertStringValueToUnits(tbfw, MeasuringUnits.MuMillimeters, 100) - ConvertStringValueToUnits(tbindent, MeasuringUnits.MuMillimeters, 100)
            m_Sbdef.SbfGeometricBounds(1) = "0 %"
            ' Invariant culture keeps a '.' decimal separator whatever the user's locale.
            m_Sbdef.SbfGeometricBounds(3) = width.ToString(CultureInfo.InvariantCulture) & " mm"
        End If

        TextBoxFrameWidth.Text = m_Sbdef.SbfGeometricBounds(3)

        ComboBoxColumns.Text = m_Sbdef.SbfCols.ToString
        TextBoxGutter.Text = m_Sbdef.Gutter
        ComboBoxBalanceColumns.Text = m_Sbdef.SbfBalanceColumns.ToString
        ComboBoxRuleAbove.Text = m_Sbdef.SbfRuleAbove.ToString
        'NOTE - Any others present but not shown above should just remain what they were coming in
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        m_Sbdef.SbfGeometricBounds(3) = TextBoxFrameWidth.Text

        ' Text that is not an integer makes Convert.ToInt32 throw, and the dialog result is then
        ' not set.
        m_Sbdef.SbfCols = Convert.ToInt32(ComboBoxColumns.Text)

        m_Sbdef.Gutter = TextBoxGutter.Text

        ' Only the first item gives True; any other index, including -1 for no selection, gives
        ' False.
        m_Sbdef.SbfBalanceColumns = ComboBoxBalanceColumns.SelectedIndex = 0

        m_Sbdef.SbfRuleAbove = ComboBoxRuleAbove.SelectedIndex = 0

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub


End Class
End Namespace
