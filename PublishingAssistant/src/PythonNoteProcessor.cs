/*
 * Runs a per-frame Python script, found by file name in the job directory, over note text and
 * carries a bookkeeping string from page to page. The constructor checks that the script exists
 * and loads its stored data. Process passes the text, job path and previous page's bookkeeping to
 * the script's ProcessNoteText function, then stores the returned bookkeeping under the current
 * page and saves it. AdjustmentResult is a separate immutable pair of flags.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace PublishingAssistant
{
    /// <summary>
    /// Run a user-defined Python processor on a piece of note text. Access a set of preconfigured variables and convention
    /// for returning values from Python. Store externally managed global state in a task-specific dictionary.
    /// </summary>
    public class PythonNoteProcessor
    {
        private readonly Job job;
        private readonly string frameName;
        private readonly string pythonNoteFile;
        private readonly PythonNoteProcessingData data;

        /// <summary>
        /// True only when the frame's script file exists; data is loaded only then, so Process
        /// needs IsActive to be true.
        /// </summary>
        public bool IsActive { get; }
        
        public PythonNoteProcessor(Job job, string frameName)
        {
            this.job = job;
            this.frameName = frameName;
            pythonNoteFile = job.JobDirectory + @"\PythonNoteProcessing_" + frameName + ".py";
            IsActive = File.Exists(pythonNoteFile);
            if (IsActive)
            {
                data = PythonNoteProcessingData.Load(pythonNoteFile);
            }
        }

        /// <summary>
        /// Return a processed version of the note text and update page-level store with externally managed global state
        /// </summary>
        public string Process(string noteText, InDesign.Page page, PADocPreferences documentPreferences)
        {
            // Input and output text are written to the import directory on every call, even when
            // the script run fails.
            File.WriteAllText(Path.Combine(job.ImportDirectory, frameName + ".Python.Input.txt"), noteText, Encoding.UTF8);
            string result = noteText;
            // The key points at the previous page: for book "B" at offset 5 this reads "B 4",
            // while the save below writes "B 5". Checked arithmetic throws if the subtraction
            // overflows.
            string pageKey = documentPreferences.BookId + " " + checked(page.DocumentOffset - 1).ToString();
            string pageBookkeeping = (data.PageBookkeeping.TryGetValue(pageKey, out string pageBK)) ? pageBK : "";
            var inVars = new Dictionary<string, string>()
            {
                { "in_notetext", noteText },
                { "in_jobpath", job.JobDirectory },
                { "in_pagebookkeeping", pageBookkeeping }
            };
            var outVars = new Dictionary<string, string>()
            {
                { "out_notetext", "" },
                { "out_pagebookkeeping", "" }
            };
            if (Utilities.PythonUtilities.Run(pythonNoteFile, "ProcessNoteText", inVars, ref outVars))
            {
                // An empty returned text keeps the original note, untrimmed.
                if (outVars["out_notetext"] != "")
                {
                    result = outVars["out_notetext"].TrimEnd();
                }
                // Bookkeeping is stored and saved only after a successful run.
                data.PageBookkeeping[documentPreferences.BookId + " " + page.DocumentOffset.ToString()] = outVars["out_pagebookkeeping"];
                data.Save();
            }
            File.WriteAllText(Path.Combine(job.ImportDirectory, frameName + ".Python.Output.txt"), result, Encoding.UTF8);
            return result;
        }
    }

    public class AdjustmentResult
    {
        public readonly bool SpacingChanged;
        public readonly bool LinesChanged;

        /// <summary>
        /// Both flags default to false.
        /// </summary>
        public AdjustmentResult()
        {
            this.SpacingChanged = false;
            this.LinesChanged = false;
        }

        public AdjustmentResult(bool spacingChanged, bool linesChanged)
        {
            this.SpacingChanged = spacingChanged;
            this.LinesChanged = linesChanged;
        }
    }
}
