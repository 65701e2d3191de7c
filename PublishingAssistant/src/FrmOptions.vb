' Lets the user view and edit application options and proxy settings. On load, values from
' AppSettings and My.Settings are copied into the checkboxes and text boxes, and the
' illustrations-folder group is enabled to match its checkbox. The Close button copies the control
' values back, saves both stores, reapplies the proxy and closes the form.
Imports PtxUtils
Imports PtxUtils.Extensions


Namespace PublishingAssistant
Friend Class FrmOptions

	''' <summary>
	''' Localization runs after InitializeComponent because it needs the controls to exist already.
	''' </summary>
	Public Sub New()
        InitializeComponent()
        NetLoc.ParatextLocalizer.Ctrl(Me)
        Icon = PaIcon
	End Sub

    Private Sub cmdClose_Click(eventSender As System.Object, eventArgs As EventArgs) Handles cmdClose.Click
        ' All AppSettings properties are assigned before WriteAllSettings, so every change from
        ' this form is persisted in one write.
        AppSettings.ValidateAfterShrinkExpand = chkValidateAfterShrinkExpand.Checked
        AppSettings.ValidateHeadersWithPage = chkValidateHeadersWhenValidatingPage.Checked
        AppSettings.AutoColumnBalance = chkAutoColBalance.Checked
        AppSettings.PreferShrinkFirst = chkPreferShrinkFirst.Checked
        AppSettings.AutoAdjustImages = chkAutoAdjustImages.Checked
        AppSettings.UseOptionalIllustrationsFolder = CheckBoxOptionFiguresFolder.Checked
        AppSettings.OptionalIllustrationsFolder = TextBoxOptionalFigFolder.Text
        AppSettings.UpdateHeaderOnValidate = Me.chkUpdateHeaderWhenValidating.Checked
        AppSettings.UpdateGutterRuleOnValidate = Me.chkUpdateGutterRuleWhenValidating.Checked
        AppSettings.AttemptOpenCorrectIDVersion = Me.chkAttemptOpenCorrectIDVersion.Checked
        AppSettings.WriteAllSettings()

        My.Settings.ProxyHost = uiProxyHost.Text
        Dim proxyPort As Integer = 0
        ' Empty or non-numeric text falls back to port 80. For example, "8080" stores 8080, while
        ' "abc" stores 80.
        If Integer.TryParse(uiProxyPort.Text, proxyPort) Then
            My.Settings.ProxyPort = proxyPort
        Else
            My.Settings.ProxyPort = 80
        End If
        My.Settings.ProxyUsername = uiProxyUsername.Text
        My.Settings.ProxyPassword = uiProxyPassword.Text
        My.Settings.SafeSave()
        ' Runs only after the new proxy values have been assigned and saved.
        SetupProxy()
        Close()
    End Sub

    Private Sub FrmOptions_Load(eventSender As System.Object, eventArgs As EventArgs) Handles MyBase.Load
        chkValidateAfterShrinkExpand.Checked = AppSettings.ValidateAfterShrinkExpand
        chkValidateHeadersWhenValidatingPage.Checked = AppSettings.ValidateHeadersWithPage
        chkAutoColBalance.Checked = AppSettings.AutoColumnBalance
        chkPreferShrinkFirst.Checked = AppSettings.PreferShrinkFirst
        chkAutoAdjustImages.Checked = AppSettings.AutoAdjustImages
        CheckBoxOptionFiguresFolder.Checked = AppSettings.UseOptionalIllustrationsFolder
        chkUpdateHeaderWhenValidating.Checked = AppSettings.UpdateHeaderOnValidate
        chkUpdateGutterRuleWhenValidating.Checked = AppSettings.UpdateGutterRuleOnValidate
        chkAttemptOpenCorrectIDVersion.Checked = AppSettings.AttemptOpenCorrectIDVersion
        TextBoxOptionalFigFolder.Text = AppSettings.OptionalIllustrationsFolder
        ' Called explicitly because assigning Checked raises CheckedChanged only when the value
        ' actually changes. If the loaded value equals the default, the group would otherwise keep
        ' its designer state.
        EnableDisableFiguresGroup()

        ' Make form always on top (so settings are not lost if focus is lost)
        Utilities.WindowUtilities.SetWindowPos(Handle.ToInt32(), -1, 0, 0, 0, 0, 3)

        'Load the proxy
        uiProxyHost.Text = My.Settings.ProxyHost
        ' The integer port is shown as text, and cmdClose_Click parses it back.
        uiProxyPort.Text = My.Settings.ProxyPort.ToString()
        uiProxyUsername.Text = My.Settings.ProxyUsername
        uiProxyPassword.Text = My.Settings.ProxyPassword

	End Sub

    Private Sub EnableDisableFiguresGroup()
        GroupBoxOptionFiguresFolder.Enabled = CheckBoxOptionFiguresFolder.Checked
    End Sub

    Private Sub FrmOptions_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Right-to-left layout is applied once the form is shown, after the Load handler has
        ' filled in the controls.
        If UiIsRTL Then Utilities.WindowUtilities.SetControlsToRTL(Me)
    End Sub

    Private Sub CheckBoxOptionFiguresFolder_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxOptionFiguresFolder.CheckedChanged
        ' Keeps the folder group's enabled state matched to the checkbox.
        EnableDisableFiguresGroup()
    End Sub

    Private Sub ButtonBrowse_Click(sender As Object, e As EventArgs) Handles ButtonBrowse.Click
        FolderBrowserDialog1.SelectedPath = TextBoxOptionalFigFolder.Text
        ' The dialog result is ignored. On Cancel, SelectedPath keeps the preset value, so the
        ' text box stays unchanged.
        FolderBrowserDialog1.ShowDialog()
        TextBoxOptionalFigFolder.Text = FolderBrowserDialog1.SelectedPath
        FolderBrowserDialog1.Dispose()
    End Sub
End Class
End Namespace
