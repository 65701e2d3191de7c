' Warns that a sidebar or figure library item referenced on the current or a preceding page has
' not yet been placed in the document. The constructor builds a localized message for the label
' and an English copy for the trace log. The two buttons record the user's choice as a status on
' the asset.
Imports NetLoc
Imports System.Media
Imports InDesign
Imports PublishingAssistant.Utilities
Imports PublishingAssistant.Extensions.IDExtensionsForSBAssets

Namespace PublishingAssistant
Friend Class FrmLibraryItemsMsgBox
	''' <summary>
	''' Localizes the designer controls; the public constructor chains here first so its label text
	''' is set afterwards.
	''' </summary>
	Private Sub New()
		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
	    ParatextLocalizer.Ctrl(Me)
	End Sub

    Private ReadOnly m_Asset As Asset
#Region "Constructors"
    Public Sub New(ByVal asset As Asset)
        Me.New
        Icon = PaIcon
        m_Asset = asset

        Dim kindOfItem As String
        Dim soughtItemName As String
        ' Names starting with "sbar" count as sidebars; any other name, for example "fig12", is
        ' labeled a figure.
        If (asset.Name.StartsWith("sbar")) Then
            kindOfItem = Localizer.Str("Sidebar", "", "", "")
            soughtItemName = m_Asset.Name
        Else
            kindOfItem = Localizer.Str("Figure", "", "", "")
            soughtItemName = m_Asset.Name
        End If

        Dim msg As String = String.Format(Localizer.Str("There is a ""{0}"" library item referenced on this page (or a preceding page).", "", "", ""), kindOfItem)

        ' The trace copy stays untranslated, so the log reads the same in every UI language.
        Dim traceText As String = String.Format("There is a ""{0}"" library item referenced on this page (or a preceding page).", kindOfItem)

        Dim importantMsg As String = soughtItemName & " - " & asset.IdentifyingTextGet()
        msg &= vbCrLf & vbCrLf & importantMsg
        traceText &= vbCrLf & vbCrLf & importantMsg

        Dim fragment As String = Localizer.Str("It has not been used in the document yet.", "", "", "")
        msg &= vbCrLf & vbCrLf & fragment
        ' In the log this sentence joins the same paragraph, while the label puts it after a blank
        ' line.
        traceText &= " It has not been used in the document yet."

        ' Send info to log
        Trace.TraceInformation("~~~ " & traceText)

        Label1.Text = msg
        SystemSounds.Asterisk.Play()
    End Sub
#End Region

    Private Sub FrmMsgBox_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' NOTE: required or control location is wrong after screen orientation change
        If UiIsRTL Then WindowUtilities.SetControlsToRTL(Me)
    End Sub

#Region "Controls"
    Private Sub ButtonDontWarnAgain_Click(sender As Object, e As EventArgs) Handles ButtonDontWarnAgain.Click
        ' Sets the asset's status from the button pressed; the other button sets NotUsing.
        StatusSet(m_Asset, AssetStatusTypes.NoWarning)
    End Sub

    Private Sub ButtonNotUsingItem_Click(sender As Object, e As EventArgs) Handles ButtonNotUsingItem.Click
        StatusSet(m_Asset, AssetStatusTypes.NotUsing)
    End Sub
#End Region
End Class
End Namespace
