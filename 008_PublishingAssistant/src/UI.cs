using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;

namespace PublishingAssistant
{
	/// <summary>
	///
	/// This class is here so that I can assert things about the messages we display to the user.
	/// Everywhere that PA popups messages to the user should go through TestableMessageBox now so that
	/// I can pass in questionable answers/responses to the questions for testing.
	///
	/// </summary>
	public static class UI
	{
		public static bool TestMode { get; private set; }
		private static string suppliedResults = "";
		private static List<string> expectedMessages;
		public static List<Action> suppliedActions = null;

		//this is a hack so that I can verify that the right UI is being shown to the user.
		private static string displayedMessage1 = "";
		internal static string SingleLineDisplayedMessage
		{
			get
			{
				return DisplayedMessage.Replace("\r", " ").Replace("\n", "");
			}
		}

		internal static string DisplayedMessage
		{
			get
			{
				var displayedMessage = displayedMessage1;
				if (displayedMessage.StartsWith("====================", StringComparison.Ordinal))
				{
					// Skips 22 characters: the 20 '=' characters of the separator plus its CRLF,
					// which TestableMessageBox writes before each message. Only the first
					// separator is removed.
					displayedMessage = displayedMessage.Substring(22);
				}
				return displayedMessage;
			}
		}

		public static string inputBoxResponse = "";

		/// Find what the next supplied result should be and remove it from the array of supplied results
		public static DialogResult NextSuppliedResult(string actualMessage)
		{
			// Each call uses one letter and one expected fragment; the fragment only has to be
			// contained in the actual message.
			if (suppliedResults.Length == 0)
			{
				throw new DataException("Ran out of expected messages.");
			}
			else if (!actualMessage.Contains(expectedMessages[0]))
			{
				throw new DataException("Unexpected message.");
			}

			expectedMessages = expectedMessages.Skip(1).ToList();

			// Any letter other than n or c counts as Yes.
			DialogResult answer = DialogResult.Yes;
			if (Char.ToLowerInvariant(suppliedResults[0]) == 'n')
			{
				answer = DialogResult.No;
			}
			else if (Char.ToLowerInvariant(suppliedResults[0]) == 'c')
			{
				answer = DialogResult.Cancel;
			}
			else if (Char.ToLowerInvariant(suppliedResults[0]) == 'y')
			{
				answer = DialogResult.Yes;
			}
			suppliedResults = suppliedResults.Substring(1);
			return answer;
		}

		public static Form uiJobSpecifications;
		public static Form uiBackupJob;
		public static Form uiDeleteJob;
		public static Form uiCreateTemplate;
		public static Form uiSubmitPODJobForm;
		public static Form uiForceComplianceForm;

		/// Pop up the next supplied action that might need to take place during TestableMessage
		private static void ExecuteNextSuppliedAction()
		{
			if (suppliedActions.Count == 0)
			{
				throw new DataException("Ran out of actions.");
			}

			suppliedActions[0].Invoke();
			suppliedActions = suppliedActions.Skip(1).ToList();
		}


		/// <summary>
		/// This method allows us to test the UI elements by providing the response that the tester
		/// expects.
		/// </summary>
		public static DialogResult TestableMessageBox(string englishText, string localizedText, string caption,
			MessageBoxButtons buttons, MessageBoxIcon icon)
		{
			Trace.TraceInformation("~~~ Question: " + englishText);
			if (TestMode)
			{
				displayedMessage1 += "====================\r\n" + englishText + "\r\n";
				return NextSuppliedResult(englishText);
			}
			else
			{
				var result = MessageBox.Show(localizedText, caption,
					buttons, icon, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly);
				Trace.TraceInformation("~~~ User Response: " + result);
				return result;
			}
		}

		public static DialogResult TestableMessageBoxWithAction(string englishText, string localizedText, string caption,
			MessageBoxButtons buttons, MessageBoxIcon icon)
		{
			Trace.TraceInformation("~~~ Question: " + englishText);
			if (TestMode)
			{
				displayedMessage1 += "====================\r\n" + englishText + "\r\n";
				// The action runs before the result is taken, so it can change state that the
				// answer depends on.
				ExecuteNextSuppliedAction();
				return NextSuppliedResult(englishText);
			}
			else
			{
				var result = MessageBox.Show(localizedText, caption,
					buttons, icon, MessageBoxDefaultButton.Button1, MessageBoxOptions.DefaultDesktopOnly);
				Trace.TraceInformation("~~~ User Response: " + result);
				return result;
			}
		}

		public static void TestableWarningShowDialog(string warningText,
			out DialogResult userResponse,
			out bool doNotTellAgain)
		{
			// This always uses the script and never shows a dialog, taking two results: the
			// response, then a Yes/No for "don't tell again".
			displayedMessage1 += "====================\r\n" + warningText + "\r\n";
			userResponse = NextSuppliedResult(warningText);
			doNotTellAgain = NextSuppliedResult("not again") == DialogResult.Yes;
		}

		public static void Beep()
		{
			if (!TestMode)
			{
				Microsoft.VisualBasic.Interaction.Beep();
			}
		}

		public static void TestSetup()
		{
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
		/// Replaces the script without clearing the collected messages or leaving TestMode.
		/// </summary>
		public static void MoreDialogResults(string suppliedResultsValue, List<string> expectedMessagesValue)
		{
			suppliedResults = suppliedResultsValue;
			expectedMessages = expectedMessagesValue;
		}
	}
}
