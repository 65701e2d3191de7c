' Provides a modal dialog for editing one property value, either as free text or by picking from a
' fixed drop-down list. The constructor splits an incoming "name = value" string, fills the
' controls, and records which control is showing. PropertyValue rebuilds the result string in the
' same shape as the input. Pressing OK can first open a frame-name dialog and keep the chosen name
' as a second value.
Imports NetLoc

Namespace PublishingAssistant
Public Class FrmEditProperty
    Private ReadOnly m_OriginalpropertyValue As String = ""
    Private ReadOnly m_PropertyName As String = ""
    Private ReadOnly m_PropertyValue1 As String = ""
    ''' <summary>
    ''' Holds the text after " = " for glue-to-point values, or the frame name chosen when OK is
    ''' pressed. When it is non-empty, PropertyValue returns "selection = this".
    ''' </summary>
    Private m_PropertyValue2 As String = ""
    Private ReadOnly m_ShowingCombo As Boolean = False
    Private ReadOnly m_FrameName As String = ""
    Private ReadOnly m_PageDef As SBPageDefinition = Nothing

    ''' <summary>
    ''' Reached through Me.New, so the designer controls and localization are set up before the
    ''' public constructor fills in the fields.
    ''' </summary>
    Private Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ParatextLocalizer.Ctrl(Me)
        ' Add any initialization after the InitializeComponent() call.
        Icon = PaIcon
    End Sub

    Public Sub New(propertyName As String, propertyValue As String, propertyList As List(Of String),
                   pageDef As SBPageDefinition, frameName As String)
        Me.New()
        m_PageDef = pageDef
        m_FrameName = frameName
        m_OriginalpropertyValue = propertyValue
        ' The check is "> 0", so a separator at the very start is not split. For example, "Width =
        ' 5" gives the name "Width" and the value "5".
        If propertyValue.IndexOf(" = ", StringComparison.Ordinal) > 0 Then
            m_PropertyName = propertyValue.Substring(0, propertyValue.IndexOf(" = ", StringComparison.Ordinal))
            m_PropertyValue1 = propertyValue.Substring(propertyValue.IndexOf(" = ", StringComparison.Ordinal) + 3)
            ' With propertyName "Glue To Point 1" and value "Top = F2", the fields shift so the
            ' name is "Glue To Point 1", value1 is "Top" and value2 is "F2".
            If propertyName.StartsWith(Localizer.Str("Glue To Point", "", "", "")) AndAlso propertyName <> "" Then
                m_PropertyValue2 = m_PropertyValue1
                m_PropertyValue1 = m_PropertyName
                m_PropertyName = propertyName
            End If
        Else
            m_PropertyName = propertyName
            m_PropertyValue1 = propertyValue
        End If

        TextBoxPropertyName.Text = m_PropertyName
        If propertyList IsNot Nothing AndAlso propertyList.Count > 0 Then
            ComboBoxPropertyValue.Visible = True
            ComboBoxPropertyValue.DropDownStyle = ComboBoxStyle.DropDownList
            TextBoxPropertyValueText.Visible = False
            ComboBoxPropertyValue.Items.Clear()

            For Each item As String In propertyList
                ComboBoxPropertyValue.Items.Add(item)
            Next

            SetComboBoxIndex(m_PropertyValue1, ComboBoxPropertyValue, True, " - ")
            m_ShowingCombo = True
        Else
            ComboBoxPropertyValue.Visible = False
            TextBoxPropertyValueText.Visible = True
            TextBoxPropertyValueText.Text = m_PropertyValue1
            m_ShowingCombo = False
        End If
    End Sub

    ''' <summary>
    ''' Reassembles the result in the input's form. A value that had no " = " comes back as the bare
    ''' edited text.
    ''' </summary>
    Public ReadOnly Property PropertyValue As String
        Get
            If m_ShowingCombo Then
                If m_PropertyValue2 <> "" Then
                    Return ComboBoxPropertyValue.Text & " = " & m_PropertyValue2
                ElseIf m_OriginalpropertyValue.IndexOf(" = ", StringComparison.Ordinal) > 0 Then
                    Return m_PropertyName & " = " & ComboBoxPropertyValue.Text
                Else
                    Return ComboBoxPropertyValue.Text
                End If
            Else
                If m_OriginalpropertyValue.IndexOf(" = ", StringComparison.Ordinal) > 0 Then
                    Return m_PropertyName & " = " & TextBoxPropertyValueText.Text
                Else
                    Return TextBoxPropertyValueText.Text
                End If
            End If
        End Get
    End Property

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        If ComboBoxPropertyValue.Text.StartsWith("GlueToFrame") OrElse
           ComboBoxPropertyValue.Text.StartsWith("GlueToExisting") Then
            ' The form is hidden while the frame-name dialog is modal, and shown again afterwards.
            Visible = False
            Dim glueToFrameDialog As New FrmEditFrameName(m_PropertyValue2, m_PageDef, Localizer.Str("Name of Glue To Frame?", "", "", ""), m_FrameName)
            glueToFrameDialog.ShowDialog(Me)
            Dim frameName As String = glueToFrameDialog.FrameName
            glueToFrameDialog.Close()
            Visible = True
            ' An empty name leaves DialogResult unset, so this dialog stays open for another try.
            If frameName = "" Then
                Exit Sub
            End If
            m_PropertyValue2 = frameName
        End If
        DialogResult = DialogResult.OK
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace
