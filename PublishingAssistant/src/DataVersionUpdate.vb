Imports NetLoc

Namespace PublishingAssistant
''' <summary>
''' Brings a document's (and a diglot's secondary project's) Publishing Assistant data version up
''' to the program's (PAGlobal.AppDataVersion). Data written by a newer program is refused: such a
''' document is not used for the rest of the task, and such a job is not opened.
''' </summary>
Public Class DataVersionUpdate

    Private Shared ReadOnly m_DoNotUse As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_Doc As ClsDocument

    Public Sub New(doc As ClsDocument)
        m_Doc = doc
    End Sub

    ''' <summary>Documents refused during the current task may be tried again in the next one.</summary>
    Public Shared Sub ResetDoNotUseActiveIdDoc()
        m_DoNotUse.Clear()
    End Sub

    Public Shared Function DoNotUseActiveIdDoc(idDocFullName As String) As Boolean
        Return m_DoNotUse.Contains(idDocFullName)
    End Function

    ''' <summary>The major number of a data version ("6.1.0" gives 6); 0 for none.</summary>
    Private Shared Function Major(dataVersion As String) As Integer
        Dim result As Integer
        Integer.TryParse(If(dataVersion, "").Split("."c)(0), result)
        Return result
    End Function

    Private Shared Function TooNew(dataVersion As String, what As String) As Boolean
        If Major(dataVersion) <= Major(PAGlobal.AppDataVersion) Then Return False
        Dim msg As String = "{0} was made by Publishing Assistant {1}, which is newer than this program ({2})."
        UI.TestableMessageBox(String.Format(msg, what, dataVersion, PAGlobal.AppDataVersion),
                              String.Format(Localizer.Str(msg), what, dataVersion, PAGlobal.AppDataVersion),
                              Localizer.Str("Publishing Assistant"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return True
    End Function

    Public Shared Function IsJobVersionTooNew(job As Job) As Boolean
        Return TooNew(job.JobSpecs.GetValue("ppPADataVersion"), job.JobName)
    End Function

    ''' <summary>Stamps the document with the program's data version; False for a document of a newer program.</summary>
    Public Function PerformDocumentUpdate() As Boolean
        If TooNew(m_Doc.DocPrefs.PADataVersion, m_Doc.IdDoc.Name) Then
            m_DoNotUse.Add(m_Doc.IdDoc.FullName)
            Return False
        End If
        If m_Doc.DocPrefs.PADataVersion <> PAGlobal.AppDataVersion Then m_Doc.DocPrefs.PADataVersion = PAGlobal.AppDataVersion
        Return True
    End Function

    ''' <summary>Stamps the secondary project's settings file likewise; False when a newer program wrote it.</summary>
    Public Shared Function UpdateSecondaryDocPrefs(docPrefs As ClsDocPreferences, iniFilename As String) As Boolean
        Dim ini As New PtxUtils.EscapedIniFile(iniFilename)
        ini.Load()
        Dim dataVersion As String = ini.Read("Settings", "pppadataversion", "")
        If TooNew(dataVersion, IO.Path.GetFileNameWithoutExtension(iniFilename)) Then Return False
        If dataVersion <> PAGlobal.AppDataVersion Then
            ini.Write("Settings", "pppadataversion", PAGlobal.AppDataVersion)
            ini.Save()
        End If
        Return True
    End Function

End Class
End Namespace
