' Lets the user set new margins and edge spaces for the four page sides, keeping each side's
' margin and edge space in step. Four parallel TextBox arrays, indexed by side, hold the current
' and new values. Leaving a new margin box recomputes that side's new edge space, and leaving a
' new edge space box recomputes its new margin, by applying the same millimetre difference to the
' current value. Each recompute, and the OK button, runs the minimum edge space check, which marks
' boxes that are too small and keeps the dialog open. A custom width and height go straight into
' the shared calculator and can be edited only when the page size reads "Custom".
Imports System.Globalization
Imports PublishingAssistant.Utilities

Namespace PublishingAssistant.Archiving
Public Class FrmNewPODSettings

#Region "Member Variables"
   ''' <summary>
   ''' All four arrays use one index order: 0 top, 1 bottom, 2 inside, 3 outside. The Leave handlers
   ''' pass these same indexes, so reordering one array breaks the pairing.
   ''' </summary>
   Dim ReadOnly currentMargins() As TextBox
   Dim ReadOnly currentEdgeSpaces() As TextBox
   Dim ReadOnly newMargins() As TextBox
   Dim ReadOnly newEdgeSpaces() As TextBox
   Private ReadOnly calculator As PODCalculator

#End Region

#Region "Constructor"
   ''' <summary>
   ''' The arrays are filled after InitializeComponent because the text boxes exist only once it has
   ''' run. Callers go through the public constructor, which also supplies the calculator.
   ''' </summary>
   Private Sub New()
      InitializeComponent()
      NetLoc.ParatextLocalizer.Ctrl(Me)
      Me.Icon = PaIcon
      currentMargins = New TextBox() {txtCurrentTopMargin, txtCurrentBottomMargin, txtCurrentInsideMargin, txtCurrentOutsideMargin}
      currentEdgeSpaces = New TextBox() {txtCurrentTopEdgeSpace, txtCurrentBottomEdgeSpace, txtCurrentInsideEdgeSpace, txtCurrentOutsideEdgeSpace}
      newMargins = New TextBox() {txtNewTopMargin, txtNewBottomMargin, txtNewInsideMargin, txtNewOutsideMargin}
      newEdgeSpaces = New TextBox() {txtNewTopEdgeSpace, txtNewBottomEdgeSpace, txtNewInsideEdgeSpace, txtNewOutsideEdgeSpace}
   End Sub

#End Region

#Region "Public Constructor"
   ''' <summary>
   ''' Me.New runs first, so the controls and arrays are ready before the calculator is stored.
   ''' </summary>
   Public Sub New(calculator As PODCalculator)
      Me.New
      Me.calculator = calculator
   End Sub

#End Region

#Region "Form Events"
   ' Test edge space to ensure that there is enough space
   Private Function MarginValidate() As Boolean
      ' The loop checks all four sides instead of stopping at the first failure. Each short box
      ' gets a marker, and boxes that now pass have their marker cleared with Nothing.
      Dim message As String = String.Format(NetLoc.Localizer.Str("There must be at least {0} mm of edge space.", "", "", ""),
                                            PODCalculator.MinimumEdgeSpace)
      Dim enoughSpace As Boolean = True

      For i As Integer = 0 To 3
         If UnitUtilities.ConvertStringValueToUnits(newEdgeSpaces(i).Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) < PODCalculator.MinimumEdgeSpace Then
            ErrorProvider1.SetError(newEdgeSpaces(i), message)
            enoughSpace = False
         Else
            ErrorProvider1.SetError(newEdgeSpaces(i), Nothing)
         End If
      Next

      Return enoughSpace
   End Function

   Private Sub txtNewTopMargin_Leave(sender As Object, e As EventArgs) Handles txtNewTopMargin.Leave
      LeaveMargin(0)
   End Sub

   Private Sub txtNewBottomMargin_Leave(sender As Object, e As EventArgs) Handles txtNewBottomMargin.Leave
      LeaveMargin(1)
   End Sub

   Private Sub txtNewInsideMargin_Leave(sender As Object, e As EventArgs) Handles txtNewInsideMargin.Leave
      LeaveMargin(2)
   End Sub

   Private Sub txtNewOutsideMargin_Leave(sender As Object, e As EventArgs) Handles txtNewOutsideMargin.Leave
      LeaveMargin(3)
   End Sub

   ''' <summary>
   ''' New edge space = current edge space + new margin − current margin. For example, with edge
   ''' space 10, margin 15 and new margin 20, the result is 10 + 20 − 15 = 15.0 mm.
   ''' </summary>
   Private Sub LeaveMargin(index As Integer)
      newEdgeSpaces(index).Text =
               ((UnitUtilities.
                 ConvertStringValueToUnits(Me.currentEdgeSpaces(index).Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) +
                 UnitUtilities.ConvertStringValueToUnits(newMargins(index).Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)) -
                UnitUtilities.ConvertStringValueToUnits(Me.currentMargins(index).Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)).ToString(
                  "F1", CultureInfo.InvariantCulture) & " mm"
      ' The result is ignored here; only the error markers change.
      MarginValidate()
   End Sub

   Private Sub txtNewTopEdgeSpace_Leave(sender As Object, e As EventArgs) Handles txtNewTopEdgeSpace.Leave
      LeaveEdgeSpace(0)
   End Sub

   Private Sub txtNewBottomEdgeSpace_Leave(sender As Object, e As EventArgs) Handles txtNewBottomEdgeSpace.Leave
      LeaveEdgeSpace(1)
   End Sub

   Private Sub txtNewInsideEdgeSpace_Leave(sender As Object, e As EventArgs) Handles txtNewInsideEdgeSpace.Leave
      LeaveEdgeSpace(2)
   End Sub

   Private Sub txtNewOutsideEdgeSpace_Leave(sender As Object, e As EventArgs) Handles txtNewOutsideEdgeSpace.Leave
      LeaveEdgeSpace(3)
   End Sub

   ''' <summary>
   ''' This is the inverse of LeaveMargin. With margin 15, edge space 10 and new edge space 6, the
   ''' new margin is 15 + 6 − 10 = 11.0 mm.
   ''' </summary>
   Public Sub LeaveEdgeSpace(index As Integer)
      newMargins(index).Text =
            ((UnitUtilities.ConvertStringValueToUnits(currentMargins(index).Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) +
                UnitUtilities.ConvertStringValueToUnits(newEdgeSpaces(index).Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters) -
                 UnitUtilities.ConvertStringValueToUnits(currentEdgeSpaces(index).Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters)).
                 ToString("F1", CultureInfo.InvariantCulture) &
               " mm")
      MarginValidate()
   End Sub

   Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
      ' While any side fails the check, the dialog stays open with its markers shown.
      If MarginValidate() Then
         DialogResult = DialogResult.OK
         Close()
      End If
   End Sub


   Private Sub txtCustomWidth_Leave(sender As Object, e As EventArgs) Handles txtCustomWidth.Leave
      ' CInt rounds to a whole number, so 210.6 becomes 211. The box is then rewritten with the
      ' stored value.
      calculator.CustomWidth = CInt(UnitUtilities.ConvertStringValueToUnits(txtCustomWidth.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters))
      txtCustomWidth.Text = calculator.CustomWidth.ToString & " mm"
   End Sub

   Private Sub txtCustomHeight_Leave(sender As Object, e As EventArgs) Handles txtCustomHeight.Leave
      calculator.CustomHeight = CInt(UnitUtilities.ConvertStringValueToUnits(txtCustomHeight.Text, MeasuringUnits.MuMillimeters, MeasuringUnits.MuMillimeters))
      txtCustomHeight.Text = calculator.CustomHeight.ToString & " mm"
   End Sub

   Private Sub EnableDisableControls()
      ' Only the exact text "Custom" enables the custom size boxes.
      If comboPageSize.Text = "Custom" Then
         txtCustomWidth.Enabled = True
         txtCustomHeight.Enabled = True
      Else
         txtCustomWidth.Enabled = False
         txtCustomHeight.Enabled = False
      End If
   End Sub

   ''' <summary>
   ''' Running this at load sets the custom boxes correctly before any selection changes.
   ''' </summary>
   Private Sub FrmNewPODSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
      EnableDisableControls()
   End Sub

   Private Sub comboPageSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboPageSize.SelectedIndexChanged
      EnableDisableControls()
   End Sub

#End Region
End Class
End Namespace
