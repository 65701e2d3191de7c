/*
 * Sends message boxes, the library-items dialog and beeps to the real Windows Forms UI, or, after
 * TestSetup turns on test mode, to scripted answers. In test mode each prompt uses up one
 * character of the supplied-results string and one entry of the expected-messages list, checking
 * the prompt against that entry. Each message-box prompt's English text is also appended to a
 * transcript that DisplayedMessage reads. The message-box methods push an object-cache context and
 * mark the font catalog as idle while a prompt is up, and undo both in finally.
 */
using System;
using System.Collections.Generic;
using InDesign;
using System.Diagnostics;
using System.Windows.Forms;
using System.Collections.Concurrent;
using System.Data;
using System.Linq;
using NetLoc;
using PublishingAssistant;
using PublishingAssistant.Extensions;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities;

namespace PublishingAssistant
{
public static class UI
{
	public static Form JobSpecificationsHook = null; // the C# or the VB job specifications form while it is open
  public static Form BackupJobHook = null;
  public static Form DeleteJobHook = null;
  public static Form CreateTemplateHook = null;
  public static Form SubmitPODJobFormHook = null;
  public static Form ForceComplianceFormHook = null;

  private static List<string> expectedMessages = null;
  public static string InputBoxResponse
	{
		get
		{
			// Dequeues the first scripted response. First throws when the queue is empty.
			var response = InputBoxResponses.First();
			InputBoxResponses = InputBoxResponses.Skip(1).ToArray();
			return response;
		}
		set
		{
			// Setting a value replaces the whole queue with that single response.
			InputBoxResponses = new string[] { value };
		}
	}
	public static string[] InputBoxResponses;
	/// <summary>
	/// Returns a copy, so callers cannot change the pending list.
	/// </summary>
	public static string [] ExpectedMessages => expectedMessages.ToArray();
	static string suppliedResults = "";
	public static List<Action> suppliedActions = null;
	static string displayedMessage1 = "";

	public static bool TestMode { get; private set; }
	public static string SingleLineDisplayedMessage => DisplayedMessage.Replace("\r", " ").Replace("\n", "");

	public static string DisplayedMessage
	{
		get
		{
			string answer = displayedMessage1;
			// Process dividers added by TestableMessageBox. Assumes they are always at the beginning of the string.
			if (answer.StartsWith("====================", StringComparison.Ordinal))
				answer = answer.Substring(22);
			return answer;
		}
	}

	public static DialogResult NextSuppliedResult(string actualMessage)
	{
		// suppliedResults and expectedMessages are consumed in step, one item each per prompt.
		if (suppliedResults.Length == 0)
			throw new DataException("Ran out of expected messages.");
		// This is a substring match, so an expected entry "Save" accepts the prompt "Save
		// changes?".
		if (!actualMessage.Contains(expectedMessages[0]))
			throw new DataException("Unexpected message.");
		expectedMessages = expectedMessages.Skip(1).ToList();
		DialogResult answer = DialogResult.Yes;
		// An unknown letter leaves the default Yes. For example, "ycn" answers Yes, then Cancel,
		// then No.
		if (char.ToLowerInvariant(suppliedResults[0]) == 'n')
			answer = DialogResult.No;
		if (char.ToLowerInvariant(suppliedResults[0]) == 'c')
			answer = DialogResult.Cancel;
		if (char.ToLowerInvariant(suppliedResults[0]) == 'y')
			answer = DialogResult.Yes;
		if (char.ToLowerInvariant(suppliedResults[0]) == 'o')
			answer = DialogResult.OK;
		suppliedResults = suppliedResults.Substring(1);
		return answer;
	}

	static void ExecuteNextSuppliedAction()
	{
		if (suppliedActions.Count == 0)
			throw new DataException("Ran out of actions.");
		// The action runs before it is removed, so if it throws it stays at the front of the list.
		suppliedActions[0]();
		suppliedActions = suppliedActions.Skip(1).ToList();
	}
	public static DialogResult TestableLibraryItemsForm(Asset asset)
	{
		if (TestMode)
		{
			// Only the message text is computed here, for the trace. No form is created.
			var answer = LibraryItemsForm.CalculateMessage(asset).Item1;
			Trace.TraceInformation("~~~ " + answer);
			if (suppliedResults.Length == 0)
				throw new DataException("Ran out of expected messages.");
			// This needs an exact match with "Library", unlike the substring check in
			// NextSuppliedResult.
			if (expectedMessages[0] != "Library")
				throw new DataException("Unexpected message.");
			expectedMessages = expectedMessages.Skip(1).ToList();
			var result = DialogResult.Yes;
			if (char.ToLowerInvariant(suppliedResults[0]) == 'c')
				result = DialogResult.Cancel; 
			if (char.ToLowerInvariant(suppliedResults[0]) == 'o')
				result = DialogResult.OK;
			// 'w' and 'u' change the asset's status as well as answering No. Any other letter,
			// including 'n', gives Yes.
			if (char.ToLowerInvariant(suppliedResults[0]) == 'w')
			{
				asset.StatusSet(Extensions.IDExtensionsForSBAssets.AssetStatusTypes.NoWarning);
				result = DialogResult.No;
			}
			if (char.ToLowerInvariant(suppliedResults[0]) == 'u')
			{
				asset.StatusSet(Extensions.IDExtensionsForSBAssets.AssetStatusTypes.NotUsing);
				result = DialogResult.No;
			}
			suppliedResults = suppliedResults.Substring(1);
			return result;
		}
		else
		{
			using (LibraryItemsForm form = new LibraryItemsForm(asset))
			{
				return form.PAShowDialog();
			}
		}
	}
	public static DialogResult TestableMessageBox(string englishText, string localizedText, string caption, MessageBoxButtons buttons, MessageBoxIcon icon)
	{
    // This push, and the idle flag set on the next line, are undone in the finally block, even
    // when a test script throws.
    IDObjectCacheContext.SafeContextPush(false);
    FontCatalog.JustIdling = true;
		// Don't really like this hard-coded, but is better than the alternatives.
		caption = caption ?? Localizer.Str("Publishing Assistant");

    try
    {
      Trace.TraceInformation("~~~ Question: " + englishText);

      if (TestMode)
      {
        displayedMessage1 = displayedMessage1 + "====================\r\n" + englishText + "\r\n";
        return NextSuppliedResult(englishText);
      }
      else
      {
        DialogResult result;
        // A temporary TopMost owner keeps the box above other windows. The owner is disposed once
        // the box closes.
        using (var owner = new Form())
        {
          owner.TopMost = true;
          result = MessageBox.Show(owner, localizedText, caption, buttons, icon, MessageBoxDefaultButton.Button1);
        }

        Trace.TraceInformation("~~~ User Response: " + result.ToString());
        return result;
      }
    }
    finally
    {
      IDObjectCacheContext.SafeContextPop();
      FontCatalog.JustIdling = false;
    }
	}
	public static DialogResult TestableMessageBoxWithAction(string englishText, string localizedText, string caption, MessageBoxButtons buttons, MessageBoxIcon icon)
	{
    IDObjectCacheContext.SafeContextPush(false);
    FontCatalog.JustIdling = true;
    try
    {
      Trace.TraceInformation("~~~ Question: " + englishText);
      if (TestMode)
      {
        displayedMessage1 = displayedMessage1 + "====================\r\n" + englishText + "\r\n";
        // The scripted action runs while the prompt would be showing, before its answer is
        // consumed.
        ExecuteNextSuppliedAction();
        return NextSuppliedResult(englishText);
      }
      else
      {
        // Unlike TestableMessageBox, this does not default a null caption and does not use a
        // TopMost owner.
        DialogResult result = MessageBox.Show(localizedText, caption, buttons, icon, MessageBoxDefaultButton.Button1);
        Trace.TraceInformation("~~~ User Response: " + result.ToString());
        return result;
      }
    }
    finally
    {
      IDObjectCacheContext.SafeContextPop();
      FontCatalog.JustIdling = false;
    }
  }

	/// <summary>
	/// This has no TestMode check, so it always uses two scripted answers. The second must match an
	/// expected entry "not again", and only 'y' sets doNotTellAgain.
	/// </summary>
	public static void TestableWarningShowDialog(string warningText, out DialogResult userResponse, out bool doNotTellAgain)
	{
		displayedMessage1 = displayedMessage1 + "====================\r\n" + warningText + "\r\n";
		userResponse  = NextSuppliedResult(warningText);
		doNotTellAgain = NextSuppliedResult("not again") == DialogResult.Yes;
	}

	public static void Beep()
	{
		if (!TestMode)
      Console.Beep();
	}

	public static void TestSetup()
	{
		// TestMode has a private setter and is only ever set to true, so test mode stays on for
		// the rest of the process.
		TestMode = true;
		displayedMessage1 = "";
	}
	public static void TestSetup(string suppliedResultsValue, List<string> expectedMessagesValue)
	{
		TestSetup();
		suppliedResults = suppliedResultsValue;
		expectedMessages = expectedMessagesValue;
	}

	/// <summary>
	/// Replaces both queues, dropping any unused items. The transcript and TestMode are left as
	/// they are.
	/// </summary>
	public static void MoreDialogResults(string suppliedResultsValue, List<string> expectedMessagesValue)
	{
		suppliedResults = suppliedResultsValue;
		expectedMessages = expectedMessagesValue;
	}
}
}
