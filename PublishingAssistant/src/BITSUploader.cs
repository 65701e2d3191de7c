/*
 * Uploads a local file to a web server through the BITS background transfer service and writes
 * progress and errors to the trace log. Upload builds a timestamped job name and destination file
 * name, drops any earlier job with the same name, then creates, authenticates and resumes a new
 * upload job on one shared BITS manager. The Manager property is the only place the manager is
 * replaced: its setter moves the four event subscriptions from the old manager to the new one. The
 * finalizer disposes the manager and clears it through that same setter.
 */
using System;
using System.IO;

namespace PublishingAssistant;

public class BITSUploader
{
    /// <summary>
    /// Created on the first Upload and replaced after an old job is dropped; always assign through
    /// Manager so the event handlers stay attached to the current instance only.
    /// </summary>
    private System.Net.BITS.Manager manager;

    public BITSUploader()
    {
        Manager = null;
    }

    private System.Net.BITS.Manager Manager
    {
        // Synchronized locks on this instance, so a get cannot interleave with a set that is
        // unhooking and rehooking handlers on another thread.
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        get => manager;
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set
        {
            // Unsubscribing the old manager first stops its events from reaching this object after
            // it is replaced or set to null.
            if (manager != null)
            {
                manager.OnError -= manager_OnError;
                manager.OnFileTransferred -= manager_OnFileTransferred;
                manager.OnModification -= manager_OnModification;
                manager.OnTransferred -= manager_OnTransferred;
            }
            manager = value;
            if (manager == null)
                return;
            manager.OnError += manager_OnError;
            manager.OnFileTransferred += manager_OnFileTransferred;
            manager.OnModification += manager_OnModification;
            manager.OnTransferred += manager_OnTransferred;
        }
    }

    /// <summary>
    /// Use BITS to upload a local file to the Type@Execute web site.
    /// </summary>
    /// <param name="localFileName"></param>
    /// <param name="destURL"></param>
    /// <param name="serverLogonName"></param>
    /// <param name="serverPassword"></param>
    /// <param name="actualUserName"></param>
    /// <param name="destFileName"> </param>
    /// <returns></returns>
    public bool Upload(string localFileName, string destURL, string serverLogonName, string serverPassword, string actualUserName, out string destFileName)
    {
        var credentials = new System.Net.BITS.Credentials();
        // Local time, zero-padded as year-month-day-hourminutesecond, so uploads of the same file
        // by the same user get different names each second and sort by time; it holds only digits
        // and hyphens, which the escape below leaves unchanged.
        string jobPrefix = $"{DateTime.Now.Year:d4}-{DateTime.Now.Month:d2}-{DateTime.Now.Day:d2}-{DateTime.Now.Hour:d2}{DateTime.Now.Minute:d2}{DateTime.Now.Second:d2}";
        destFileName = Path.GetFileName(localFileName);
        if (destFileName != null && destFileName.EndsWith(".zop", StringComparison.InvariantCultureIgnoreCase))
        {
            // Only the last four characters change, so book.ZOP becomes book.zip.
            destFileName = destFileName.Substring(0, destFileName.Length - 4) + ".zip";
        }

        // The job name escapes the whole string, but the destination escapes only the prefix and
        // user and keeps the file's extension dot; for user Jo Smith and book.zop the job is
        // <prefix>___Jo_Smith_book_zip and the file is <prefix>___Jo_Smith_book.zip.
        var jobName = SimpleStringEscape(jobPrefix + "___" + actualUserName + "_" + destFileName);
        destFileName = SimpleStringEscape(jobPrefix + "___" + actualUserName) + "_" + destFileName;
        string destination = Path.Combine(destURL, destFileName);
        // Path.Combine joins with the Windows backslash separator, which would otherwise end up
        // inside the URL.
        destination = destination.Replace("\\", "/");

        // This check runs after the names are built, so for an empty path or a zero-length file
        // the out value is overwritten with this message and no job is created.
        if (localFileName == "" || Utilities.FileUtilities.GetFileSize(localFileName) == 0)
        {
            destFileName = "no file uploaded";
            return false;
        }
        if (Manager == null)
        {
            Manager = new System.Net.BITS.Manager();
            Manager.Jobs.Update();
        }
        // Only the first job with a matching display name is handled; the manager is then disposed
        // and recreated, and the loop must stop because the collection it enumerates belonged to
        // the disposed manager.
        foreach (System.Net.BITS.Job job in Manager.Jobs)
        {
            if (job.DisplayName != jobName)
                continue;
            if (job.State == System.Net.BITS.JobState.Transferred)
                job.Complete();
            else
                job.Cancel();
            if (job.State == System.Net.BITS.JobState.Canceled)
                job.Dispose();
            Manager.Dispose();
            Manager = new System.Net.BITS.Manager();
            break;
        }
        var newJob = new System.Net.BITS.Job(jobName, System.Net.BITS.JobType.Upload, System.Net.BITS.JobPriority.Normal){AutoComplete = true, AutoCancelOnTransientError =false};
        credentials.UserName.Clear();
        foreach (var c in serverLogonName)
            credentials.UserName.AppendChar(c);
        foreach (var c in serverPassword)
            credentials.Password.AppendChar(c);
        credentials.Target = System.Net.BITS.AuthTarget.Server;
        credentials.Scheme = System.Net.BITS.AuthScheme.Ntlm;
        newJob.Files.Add(destination, localFileName);
        Manager.Jobs.Add(newJob);
        if (newJob.CanActivate)
            newJob.Activate();
        // Credentials are applied after activation and before Resume, and the NTLM server logon
        // name and password are copied into them one character at a time.
        newJob.SetCredentials(credentials);
        // A true result means the transfer was started, not that it finished; progress and errors
        // arrive later through the event handlers.
        if (!newJob.CanResume)
        {
            return false;
        }

        newJob.Resume();        
        return true;
    }

    private static string SimpleStringEscape(string s)
    {
        return s.Replace(" ", "_").Replace(".", "_");
    }

    /// <summary>
    /// Disposal errors are swallowed because an exception that escapes a finalizer ends the
    /// process; setting Manager to null afterwards unhooks the handlers.
    /// </summary>
    ~BITSUploader()
    {
        if (Manager == null) 
            return;
        try
        {
            Manager.Dispose();
        }
        catch
        {
            // ignored
        }
        Manager = null;
    }

    private void manager_OnError(object sender, System.Net.BITS.JobErrorEventArgs e)
    {
        System.Diagnostics.Trace.TraceError("BITS OnError {0}", e.Error.Description);
    }

    private void manager_OnFileTransferred(object sender, System.Net.BITS.FileTransferredEventArgs e)
    {
    }

    private void manager_OnModification(object sender, System.Net.BITS.JobModificationEventArgs e)
    {
        System.Diagnostics.Trace.TraceInformation("BITS OnModification, Job {0}: {1} {2}/{3}", e.Job.DisplayName, e.Job.State, e.Job.Progress.BytesTransferred, e.Job.Progress.BytesTotal);
        // A modification event can carry an error, which is logged in addition to the progress
        // line.
        if (e.Error != null)
            System.Diagnostics.Trace.TraceError("BITS Error {0}", e.Error.Description);
    }

    private void manager_OnTransferred(object sender, System.Net.BITS.JobTransferredEventArgs e)
    {
    }
}
