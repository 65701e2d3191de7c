Imports System.Globalization
Imports PublishingAssistant.Utilities

Namespace PublishingAssistant.Archiving
''' <summary>
''' Submit stays disabled until the margins are recalculated for the chosen size and pass every
''' check.
''' </summary>
Public Class FrmForceCompliance
    Private ReadOnly submission As Submission

    ' Used to keep track of whether the edge space has been calculated
    Private calculated As Boolean

    ' Used to hold the calculated edge space to be returned
    Private actualEdgeSpaces As Double()

    Private Const EDGESPACE_ERROR_MESSAGE As String = "All margins must be > 5mm."
    Private Const RECALCULATE_ERROR_MESSAGE As String = "Recalculation required."
    Private Const NOT_CROPPABLE_ERROR_MESSAGE As String = "Edge spaces would require cropping."
    ''' <summary>
    ''' {0} receives the rejected text as typed.
    ''' </summary>
    Private Const INVALID_STRING_ERROR_MESSAGE As String = "{0} is not a valid measurement."
    ''' <summary>
    ''' Placeholder constructor.  This should never be called except from the designer.
    ''' </summary>
    Private Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Set up the dialog according to the Paratext UI language.
        NetLoc.ParatextLocalizer.Ctrl(Me)

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Initialize the dialog
    ''' </summary>
    ''' <param name="submission">the current submission</param>
    Public Sub New(submission As Submission)

        ' Runs InitializeComponent and localization before the submission is stored.
        Me.New()

        ' Add any initialization after the InitializeComponent() call.
        Icon = Module1.PaIcon
        Me.submission = submission

    End Sub


    ''' <summary>
    ''' The text boxes are filled first and calculated is then reset, so the dialog opens needing a
    ''' recalculation. Setting SelectedIndex also fires SelectedIndexChanged.
    ''' </summary>
    Private Sub FrmForceCompliance_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Add page sizes
        CompliantSizeComboBox.Items.Clear()
        ' The displayed list must stay in the same order as PageSizes(), because GetTargetPageSize
        ' maps the selected index straight into PageSizes().
        CompliantSizeComboBox.Items.AddRange(PODCalculator.FormattedPageSizes().ToArray())

        ' Show the currently set inside edge space
        SetEdgeSpaces(submission.GetMinimumInsideEdgeSpace)

        ' Set calculated boolean since SetEdgeSpaces will get confused
        calculated = False

        ' Set the combobox index to the closest larger standard page size
        CompliantSizeComboBox.SelectedIndex = PODCalculator.PageSizes().
            IndexOf(PODCalculator.ClosestDefaultPageSize(submission.GetInsidePageSize))

        SetErrorTextLabel()

        loaded = True
    End Sub

    ''' <summary>
    ''' Returns the text of the first invalid box in top, inside, bottom, outside order, or Nothing
    ''' when all four pass. An empty box returns "", not Nothing, so it is still reported.
    ''' </summary>
    Private Function InvalidValue() As String
        If Not ParseUtilities.ValidateNonNegativeDouble(TopTargetEdgeTextBox.Text) Then Return TopTargetEdgeTextBox.Text

        If Not ParseUtilities.ValidateNonNegativeDouble(InsideTargetEdgeTextBox.Text) Then Return InsideTargetEdgeTextBox.Text

        If Not ParseUtilities.ValidateNonNegativeDouble(BottomTargetEdgeTextBox.Text) Then Return BottomTargetEdgeTextBox.Text

        If Not ParseUtilities.ValidateNonNegativeDouble(OutsideTargetEdgeTextBox.Text) Then Return OutsideTargetEdgeTextBox.Text

        Return Nothing
    End Function

    ''' <summary>
    ''' Get the edge spaces that the user has entered, in top, inside, bottom, outside order
    ''' </summary>
    ''' <returns>The edgespaces entered, as an array in order top, inside, bottom, outside</returns>
    Private Function GetEnteredValues() As Double()
        ' Upper bound 3 gives four elements, indexed the same way SetEdgeSpaces reads them.
        Dim values As Double() = New Double(3) {}
        values(0) = ParseUtilities.ParseDouble(TopTargetEdgeTextBox.Text)
        values(1) = ParseUtilities.ParseDouble(InsideTargetEdgeTextBox.Text)
        values(2) = ParseUtilities.ParseDouble(BottomTargetEdgeTextBox.Text)
        values(3) = ParseUtilities.ParseDouble(OutsideTargetEdgeTextBox.Text)

        Return values
    End Function
    ''' <summary>
    ''' Returns the edge space array, which has been recalculated
    ''' </summary>
    ''' <returns>The edgespace array.</returns>
    Public Function GetEdgeSpaceArray() As Double()
        Return actualEdgeSpaces
    End Function

    Public Function GetTargetPageSize() As Size
        ' Relies on the combobox and PageSizes() sharing one order.
        Return PODCalculator.PageSizes()(CompliantSizeComboBox.SelectedIndex)
    End Function

    ''' <summary>
    ''' Sets the edge spaces in the textboxes
    ''' </summary>
    ''' <param name="edgeSpaces">The edge spaces to set, which is expected to be in top, inside, bottom, outside order.</param>
    Private Sub SetEdgeSpaces(edgeSpaces As Double())
        ' Store the array before touching any text box, since each TextChanged runs
        ' SetErrorTextLabel, which reads this array.
        actualEdgeSpaces = edgeSpaces
        TopTargetEdgeTextBox.Text = FormatEdgeSpace(edgeSpaces(0))
        BottomTargetEdgeTextBox.Text = FormatEdgeSpace(edgeSpaces(2))
        InsideTargetEdgeTextBox.Text = FormatEdgeSpace(edgeSpaces(1))
        OutsideTargetEdgeTextBox.Text = FormatEdgeSpace(edgeSpaces(3))
    End Sub

    Private Function FormatEdgeSpace(edgeSpace As Double) As String
        ' Keeps a value just under the minimum from rounding up to it. If the minimum is 5, 4.96
        ' would show as "5.0" yet still be rejected, so it shows as "4.9".
        If edgeSpace > PODCalculator.MinimumEdgeSpace() - 0.1 AndAlso edgeSpace < PODCalculator.MinimumEdgeSpace() Then
            Return (PODCalculator.MinimumEdgeSpace() - 0.1).ToString("F1", CultureInfo.InvariantCulture)
        End If

        Return edgeSpace.ToString("F1", CultureInfo.InvariantCulture)
    End Function

    Private Sub RecalcTopBottomButton_Click(sender As Object, e As EventArgs) Handles RecalcTopBottomButton.Click
        Dim edgeSpaces As Double() = PODCalculator.RecalculateEdgeSpace(submission.GetInsidePageSize,
            GetTargetPageSize(), submission.GetMinimumInsideEdgeSpace, GetEnteredValues(), True)

        SetEdgeSpaces(edgeSpaces)
        ' Set after SetEdgeSpaces, because writing the text boxes fires their TextChanged
        ' handlers, which clear calculated again.
        calculated = True

        SetErrorTextLabel()
    End Sub

    Private Sub RecalcInOutsideButton_Click(sender As Object, e As EventArgs) Handles RecalcInOutsideButton.Click
        Dim edgeSpaces As Double() = PODCalculator.RecalculateEdgeSpace(submission.GetInsidePageSize,
            GetTargetPageSize(), submission.GetMinimumInsideEdgeSpace, GetEnteredValues(), False)

        SetEdgeSpaces(edgeSpaces)
        ' Same as the top/bottom recalculation except for the final False argument.
        calculated = True

        SetErrorTextLabel()
    End Sub

    Private Sub CompliantSizeComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CompliantSizeComboBox.SelectedIndexChanged
        calculated = False
        SetErrorTextLabel()
    End Sub

    Private Sub InsideTargetEdgeTextBox_TextChanged(sender As Object, e As EventArgs) Handles InsideTargetEdgeTextBox.TextChanged
        calculated = False
        SetErrorTextLabel()
    End Sub

    Private Sub TopTargetEdgeTextBox_TextChanged(sender As Object, e As EventArgs) Handles TopTargetEdgeTextBox.TextChanged
        calculated = False
        SetErrorTextLabel()
    End Sub

    Private Sub OutsideTargetEdgeTextBox_TextChanged(sender As Object, e As EventArgs) Handles OutsideTargetEdgeTextBox.TextChanged
        calculated = False
        SetErrorTextLabel()
    End Sub

    Private Sub BottomTargetEdgeTextBox_TextChanged(sender As Object, e As EventArgs) Handles BottomTargetEdgeTextBox.TextChanged
        calculated = False
        SetErrorTextLabel()
    End Sub

    Private Sub SetErrorTextLabel()
        'First check if values aren't under 5mm.
        Dim edgeSpaceBelow As Boolean = False
        ' Checks the stored array from the last SetEdgeSpaces call, not the typed text. Edited
        ' text only counts after a recalculation.
        For Each edgeSpace As Double In GetEdgeSpaceArray()
            If edgeSpace < PODCalculator.MinimumEdgeSpace() Then
                edgeSpaceBelow = True
            End If
        Next

        'Verify that all submitted edgespaces have values
        Dim invalidString As String = InvalidValue()
        ' Only the first failing check is shown: invalid text, then a needed recalculation, then
        ' the minimum, then cropping. Submit is enabled only when all of them pass.
        If invalidString IsNot Nothing Then
            SubmitButton.Enabled = False
            ErrorTextLabel.Text = String.Format(NetLoc.Localizer.Str(INVALID_STRING_ERROR_MESSAGE, "", "", ""), invalidString)
        ElseIf Not calculated Then
            SubmitButton.Enabled = False
            ErrorTextLabel.Text = NetLoc.Localizer.Str(RECALCULATE_ERROR_MESSAGE, "", "", "")
        ElseIf edgeSpaceBelow Then
            ' In the event that the edgespace is below 5mm, warn.
            SubmitButton.Enabled = False
            ErrorTextLabel.Text = NetLoc.Localizer.Str(EDGESPACE_ERROR_MESSAGE, "", "", "")
        ElseIf PODCalculator.CalculateAdditionalEdgeSpace(submission.GetInsidePageSize, GetTargetPageSize(),
            submission.GetMinimumInsideEdgeSpace, GetEdgeSpaceArray()) Is Nothing Then
            ' In the event that the edgespaces are below the calculated amount to satisfy cropping
            SubmitButton.Enabled = False
            ' A Nothing result from CalculateAdditionalEdgeSpace is treated as needing cropping.
            ErrorTextLabel.Text = NetLoc.Localizer.Str(NOT_CROPPABLE_ERROR_MESSAGE, "", "", "")
        Else
            SubmitButton.Enabled = True
            ErrorTextLabel.Text = String.Empty
        End If
    End Sub

    Private Property loaded As Boolean = False
End Class
End Namespace
