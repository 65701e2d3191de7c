Imports PublishingAssistant.Utilities
Imports System.IO
Imports NetLoc
Imports SIL.Scripture
Imports Paratext

Namespace PublishingAssistant
Partial Public Class FrmPublishingAssistant
    Inherits System.Windows.Forms.Form

    Private WithEvents m_Localizer As ParatextLocalizer = Nothing  'NetLoc ParatextLocalizer
    Public isReady As Boolean = False

    ' Overrides CreateParams in order to add the system menu and minimize box
    ' and to remove the maximize box.
    Protected Overrides ReadOnly Property CreateParams() As Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.Style = cp.Style Or &H80000 Or &H20000 ' WS_SYSMENU, WS_MINIMIZEBOX
            cp.Style = cp.Style And Not &H10000  ' - WS_MAXIMIZEBOX
            Return cp
        End Get
    End Property

    Public Sub New()
        Try
            ' This call is required by the designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            If PAGlobal.NetLocInitialized Then
                'NOTE: Normally, NetLoc would enter the .Resx file based on calling TextControl.Ctrl, but this is
                ' because it is being translated in another assembly. The original resx file for the form is in the
                ' PublishingAssistant assembly, which is why it is trying to fix that. We need NetLoc to enter the
                ' strings in our assembly.
                ParatextLocalizer.Ctrl(Me)
            End If
            ' One-time setup guarded by a shared flag. The flag is set only after every step
            ' succeeds, so if any step throws, the next form constructed runs the whole block
            ' again.
            If PAGlobal.NetLocInitialized = False Then
                ' GetEntryAssembly returns Nothing when the process was started from unmanaged
                ' code, so AppVersion keeps its earlier value in that case.
                If IsNothing(System.Reflection.Assembly.GetEntryAssembly()) = False Then
                    PAGlobal.AppVersion = System.Reflection.Assembly.GetEntryAssembly.GetName.Version.ToString
                End If
                Paratext.Data.ParatextInfo.ParatextVersion = New System.Version("9.0.0.0")
                ' In test mode the ParatextData registration implementation is left as it was.
                If Not UI.TestMode = True Then
                    Paratext.Data.Users.RegistrationInfo.Implementation = New PARegistrationInfo
                End If
                PAGlobal.AppSettings = New ApplicationSettings
                SetupLocalizer()
                PAGlobal.NetLocInitialized = True
            End If
            ' These folders are read on every construction, outside the one-time block.
            PAGlobal.SettingsFolder = RegistryWOW6432.GetSettingsFolder()
            PAGlobal.P7SettingsFolder = RegistryWOW6432.GetP7SettingsFolder()

            ' The factory delegates must be assigned before anything asks YYYUtilities to create a
            ' page or document. Assigning them again is harmless because the same methods are
            ' assigned each time.
            YYYUtilitiesInitialize()

            ' Logging starts last, so earlier failures are recorded only in StartupLog.txt.
            StartLogging()
        Catch ex As PAException
            ' Something went wrong. Report error message to user.
            ex.ReportToUser()
            File.AppendAllText(Path.Combine(PathUtilities.WritableDataPath, "StartupLog.txt"),
                               vbCrLf & "Date: " & DateTime.Now.ToString & vbCrLf &
                               "Version: " & PAGlobal.AppVersion & vbCrLf & "Exception:" & vbCrLf & ex.ToString() & vbCrLf & vbCrLf)
            ' Rethrowing keeps the original stack and stops the half-built form from being used.
            Throw
        Catch ex As Exception
            'A CaptureFinishedException is not reported to the user
            'We need to throw this error to stop the program.
            If Not ex.ToString.Contains("CaptureFinishedException") Then
                    MsgBox("Problem starting Publishing Assistant. Error: " & ex.ToString)
                    File.AppendAllText(Path.Combine(PathUtilities.WritableDataPath, "StartupLog.txt"),
                                       vbCrLf & "Date: " & DateTime.Now.ToString & vbCrLf &
                                       "Version: " & PAGlobal.AppVersion & vbCrLf & "Exception:" & vbCrLf &
                                       ex.ToString() & vbCrLf & vbCrLf)
            End If
            ' Rethrown even when nothing was reported, so startup still stops.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Assigns the function objects for YYYUtilities to objects out of this project
    ''' </summary>
    ''' <remarks>
    ''' Ideally, the YYYUtilities would get reorganized into logical areas and these area-specific
    ''' functions would get moved to the same assemblies as their class (in many cases).
    ''' </remarks>
    Public Shared Sub YYYUtilitiesInitialize()
        Utilities.YYYUtilities.CreateSBPage = AddressOf ClsSBPage.YYYFactory
        Utilities.YYYUtilities.CreateClsDocument = AddressOf ClsDocument.YYYFactory
    End Sub
End Class
End Namespace
