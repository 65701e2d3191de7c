/*
 * Builds a ribbon that explains why a saved window could not be restored, for example because
 * projects or resources are missing or the window failed to load. The constructor checks cases in
 * a fixed order: a plugin error, a layout without referenced-project data, an FcbhAudio
 * unsupported project, a study Bible additions text without its base, a load error, and finally
 * lists of missing projects and resources. Each case finishes with a single SetMessage call. Link
 * spans carry the two constant targets, and Message_LinkClicked maps a clicked target back to
 * SendReceiveClicked or InstallResourcesClicked.
 */
using Paratext.Base.ParatextWindows;
using Paratext.Data;
using Paratext.Base.Themes.HtmlUI;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Paratext.Base
{
	public partial class MissingProjectRibbonMessage : RibbonWarningMessage
	{
		/// <summary>
		/// These strings are placed on LabelLinkSpan entries and compared in Message_LinkClicked to
		/// choose which event to raise, so the two values must differ; otherwise both links would
		/// raise SendReceiveClicked.
		/// </summary>
		private const string useSendReceive = "use:SendReceive";
		private const string useInstallResources = "use:InstallResources";

		/// <summary>
		/// Each event is raised with this ribbon as sender and EventArgs.Empty;
		/// MessageDismissedClicked can only fire for Warning ribbons, because only they subscribe
		/// to MessageDismissed.
		/// </summary>
		public event System.EventHandler SendReceiveClicked;
		public event System.EventHandler InstallResourcesClicked;
		public event System.EventHandler MessageDismissedClicked;

		/// <summary>
		/// These expose the same target strings the link spans use, so outside code can match links
		/// without copying the literals.
		/// </summary>
		public string UseSendReceive => useSendReceive;
		public string UseInstallResources => useInstallResources;

		/// <summary>
		/// This constructor sets no content and subscribes no handlers, so none of the three events
		/// is ever raised from an instance built this way.
		/// </summary>
		public MissingProjectRibbonMessage()
		{
		}

		/// <summary>
		/// The checks run in order and the first one that matches wins: a plugin window with a load
		/// exception shows the plugin error even when the missing lists are non-empty. The missing
		/// lists are only read after the earlier cases have returned.
		/// </summary>
		public MissingProjectRibbonMessage(
			ParatextWindowMemento failedMemento, string windowName, System.Exception exceptionWhenLoading,
			List<ReferencedProject> missingResources, List<ReferencedProject> missingProjects, RibbonMessageType messageType,
			bool isComparativeTextError, bool isTextCollection, bool isInterlinearSetup = false)
		{
			NetLoc.ParatextLocalizer.Ctrl(this);
			MessageType = messageType;
			Dock = DockStyle.Top;
			// Only Warning ribbons can be dismissed; every other type gets the confirmation icon
			// and no dismiss button.
			ShowDismissButton = messageType == RibbonMessageType.Warning;
			Icon = messageType == RibbonMessageType.Warning ? RibbonIconType.Warning : RibbonIconType.Confirmation;
			Visible = true;
			UnderlineLinksWhenHoverOverLabel = true;
			AutoDismissMilliseconds = 0;
			AutoSizeMode = AutoSizeMode.GrowAndShrink;
			AutoSize = true;
			Location = new Point(3, 59);
			MessageType = messageType;
			Name = "rbnMissingProjects";
			Size = new Size(1154, 26);
			// The handlers are subscribed before any branch returns, so links added by every
			// branch below reach Message_LinkClicked.
			LinkClicked += Message_LinkClicked;
			if (ShowDismissButton)
				MessageDismissed += Message_MessageDismissed;
			// A plugin memento that comes with an exception shows only the bold heading and the
			// exception text, with no links.
			if (failedMemento is Plugins.PluginWindowMemento && exceptionWhenLoading != null)
			{
				var msg = string.Format(NetLoc.Localizer.Str("An error occurred when loading plugin {0}:"), windowName);
				SetMessage(
					new LabelTextSpan(msg, null, new TextStyle(true)),
					new LabelNewLineSpan(),
					new LabelTextSpan(exceptionWhenLoading.Message));
				return;
			}
			// If exceptionWhenLoading is not null, a different message is reported, so the
			// following 'if' will trigger unless this is a plugin while whose loading failed.
			if (exceptionWhenLoading == null && !isInterlinearSetup)
			{
				// The following `if` responds to received windows that are from an early test build of 9.0:
				// They have these fields null (since they were created before being saved), and will get
				// the following exception when attempting to Load().
				if ((failedMemento.AllReferencedProjects?.Count ?? 0) == 0)
				{
					var msg = string.Format(NetLoc.Localizer.Str("There was a problem restoring the {0}."), windowName);
					SetMessage(
						new LabelTextSpan(msg, null, new TextStyle(true)),
						new LabelNewLineSpan(),
						new LabelNewLineSpan(),
						new LabelTextSpan(NetLoc.Localizer.Str("Window layout was created by an early test version of Paratext 9.0 and doesn't contain information needed to give details about missing projects or resources.")));
					return;
				}
			}

			// This message lists only failedMemento.ScrTextName and offers no link, because
			// Send/Receive or installing resources cannot make such a project usable.
			if (failedMemento != null && failedMemento.ScrTextId != null &&
			    ( ScrTextCollection.IsUnsupportedProjectById(failedMemento.ScrTextId) == UnsupportedReason.FcbhAudio  ) 
				)
			{
				var msgs = new List<ILabelSpan>();
					msgs.Add(new LabelTextSpan(NetLoc.Localizer.Str("The current saved layout includes projects or resources which are not compatible with this version of Paratext: ")));
                	msgs.Add(new LabelTextSpan(failedMemento.ScrTextName));
                	msgs.Add(new LabelNewLineSpan());
                	msgs.Add(new LabelTextSpan(NetLoc.Localizer.Str("To open these projects or resources, you need to install the latest version of Paratext.")));
                	msgs.Add(new LabelNewLineSpan());
					msgs.Add(new LabelTextSpan(NetLoc.Localizer.Str("Contact your Paratext supporter if you need help to do this.")));
					SetMessage(msgs);
				return;
			}


			// This check runs after the unsupported-project check, so an FcbhAudio project never
			// reaches it.
			if (IsSbaMissingBaseProject(failedMemento))
			{
				var msgs = new List<ILabelSpan>();
				var scrText = ScrTextCollection.FindById(failedMemento.ScrTextId, failedMemento.ScrTextName);
				// scrText is not null here, because IsSbaMissingBaseProject just found a text with
				// the same id and name.
				msgs.Add(new LabelTextSpan(string.Format(NetLoc.Localizer.Str("{0} can not be displayed because its base project is currently unavailable: {1}"), scrText.Name, scrText.Settings.TranslationInfo.BaseProjectName)));
				msgs.Add(new LabelNewLineSpan());
				string sendReceive = NetLoc.Localizer.Str("To make projects available, use Send/Receive projects.");
				msgs.Add(new LabelLinkSpan(useSendReceive,
					new LabelTextSpan(sendReceive, null, new TextStyle(true))));
				msgs.Add(new LabelNewLineSpan());
				msgs.Add(new LabelTextSpan(NetLoc.Localizer.Str("If these projects are not available via Send/Receive, contact your project administrator.")));
				SetMessage(msgs);
				return;
			}

			// This branch is reached with a load exception, or with no exception and both lists
			// empty; in the second case only the bold heading is shown.
			if (exceptionWhenLoading != null || (missingProjects.Count == 0 && missingResources.Count == 0))
			{
				string msg = string.Format(NetLoc.Localizer.Str("An error occurred when loading {0}:"), windowName);
				if (exceptionWhenLoading == null)
					SetMessage(new LabelTextSpan(msg, null, new TextStyle(true)));
				else
					SetMessage(
						new LabelTextSpan(msg, null, new TextStyle(true)),
						new LabelNewLineSpan(),
						new LabelTextSpan(exceptionWhenLoading.Message));
				return;
			}

			// The message is built from a projects section, a separator when both sections are
			// present, and a resources section, then set once at the end.
			List<ILabelSpan> msgList = new List<ILabelSpan>();
			if (missingProjects.Count > 0)
			{
				// Comparative-text errors use their own heading; other windows pick a heading from
				// isTextCollection and isInterlinearSetup.
				if (isComparativeTextError)
				{
					msgList.Add(new LabelTextSpan(NetLoc.Localizer.Str("The following projects used as comparative texts could not be found:")));
					msgList.Add(new LabelNewLineSpan());
					var missingProjectsMsg = string.Join(", ", missingProjects.Select(p => p.ProjectName));
					msgList.Add(new LabelTextSpan(missingProjectsMsg));
					msgList.Add(new LabelNewLineSpan());
					string sendReceive = NetLoc.Localizer.Str("To make projects available, use Send/Receive projects.");
					msgList.Add(new LabelLinkSpan(useSendReceive,
						new LabelTextSpan(sendReceive, null, new TextStyle(true))));
					msgList.Add(new LabelNewLineSpan());
					msgList.Add(new LabelTextSpan(NetLoc.Localizer.Str("If these projects are not available via Send/Receive, contact your project administrator.")));
				}
				else
				{
					var msg = string.Format(NetLoc.Localizer.Str("This layout includes projects that are currently unavailable: "));
					// isTextCollection takes priority, so when both flags are true the text
					// collection wording is used, not the interlinear wording.
					if (isTextCollection)
						msg = string.Format(NetLoc.Localizer.Str("This text collection includes projects that are currently unavailable: "));
					else if (isInterlinearSetup)
						msg = NetLoc.Localizer.Str("This interlinear selection requires projects that are currently unavailable: ");

					msgList.Add(new LabelTextSpan(msg));
					msgList.Add(new LabelNewLineSpan());
					// The project names are joined with ", ", so two missing projects ABC and XYZ
					// appear as "ABC, XYZ" on their own line.
					msgList.Add(new LabelTextSpan(string.Join(", ", missingProjects.Select(p => p.ProjectName))));
					msgList.Add(new LabelNewLineSpan());
					string sendReceive = NetLoc.Localizer.Str("To make projects available, use Send/Receive projects.");
					msgList.Add(new LabelLinkSpan(useSendReceive,
						new LabelTextSpan(sendReceive, null, new TextStyle(true))));
					msgList.Add(new LabelNewLineSpan());
					msgList.Add(new LabelTextSpan(NetLoc.Localizer.Str("If these projects are not available via Send/Receive, contact your project administrator.")));
				}
			}

			// Two line breaks separate the projects section from the resources section, and are
			// added only when both sections exist.
			if (missingProjects.Count > 0 && missingResources.Count > 0)
			{
				msgList.Add(new LabelNewLineSpan());
				msgList.Add(new LabelNewLineSpan());
			}

			// The resources section mirrors the projects section, but its link uses the
			// install-resources target so the click raises InstallResourcesClicked.
			if (missingResources.Count > 0)
			{
				if (isComparativeTextError)
				{
					msgList.Add(new LabelTextSpan(NetLoc.Localizer.Str("The following resources used as comparative texts could not be found:")));
					msgList.Add(new LabelNewLineSpan());
					var missingResourcesMsg = string.Join(", ", missingResources.Select(p => p.ProjectName));
					msgList.Add(new LabelTextSpan(missingResourcesMsg));
					msgList.Add(new LabelNewLineSpan());
					string installResource = NetLoc.Localizer.Str("To make resources available, use Download/Install resources.");
					msgList.Add(new LabelLinkSpan(useInstallResources,
						new LabelTextSpan(installResource, null, new TextStyle(true))));
					msgList.Add(new LabelNewLineSpan());
					msgList.Add(new LabelTextSpan(NetLoc.Localizer.Str("If these resources are not available, contact your Paratext supporter.")));
				}
				else
				{
					var msg = string.Format(NetLoc.Localizer.Str("This layout includes resources that are currently unavailable: "));
					if (isTextCollection)
						msg = string.Format(NetLoc.Localizer.Str("This text collection includes resources that are currently unavailable: "));
					else if (isInterlinearSetup)
						msg = NetLoc.Localizer.Str("This interlinear selection requires resources that are currently unavailable: ");

					msgList.Add(new LabelTextSpan(msg));
					msgList.Add(new LabelNewLineSpan());
					msgList.Add(new LabelTextSpan(string.Join(", ", missingResources.Select(p => p.ProjectName))));
					msgList.Add(new LabelNewLineSpan());
					string installResource = NetLoc.Localizer.Str("To make resources available, use Download/Install resources.");
					msgList.Add(new LabelLinkSpan(useInstallResources,
						new LabelTextSpan(installResource, null, new TextStyle(true))));
					msgList.Add(new LabelNewLineSpan());
					msgList.Add(new LabelTextSpan(NetLoc.Localizer.Str("If these resources are not available, contact your Paratext supporter.")));
				}
			}

			if (missingProjects.Count == 0 && missingResources.Count == 0)
			{
				msgList.Add(new LabelNewLineSpan());
				msgList.Add(new LabelNewLineSpan());
				msgList.Add(new LabelTextSpan(NetLoc.Localizer.Str("A resource that is normally installed with Paratext must be missing.")));
			}

			// All the spans collected above are passed to SetMessage in a single call, after the
			// separators and sections are in place.
			SetMessage(msgList);
		}

		/// <summary>
		/// Returns true only when a text with the memento's id and name is found, is marked as
		/// study Bible additions, and has no base ScrText; returns false for a null memento.
		/// </summary>
		private bool IsSbaMissingBaseProject(ParatextWindowMemento memento)
		{
			if (memento == null)
				return false;
			var scrText = ScrTextCollection.FindById(memento.ScrTextId, memento.ScrTextName);
			return scrText != null && scrText.Settings.IsStudyBibleAdditions &&
				scrText.Settings.TranslationInfo.BaseScrText == null;
		}

		/// <summary>
		/// Any target other than the two constants is ignored.
		/// </summary>
		void Message_LinkClicked(string target)
		{
			if (target == useSendReceive)
				SendReceiveClicked?.Invoke(this, System.EventArgs.Empty);
			else if (target == useInstallResources)
				InstallResourcesClicked?.Invoke(this, System.EventArgs.Empty);
		}

		/// <summary>
		/// The dismissal is raised again with this ribbon as sender, so subscribers do not need to
		/// hook MessageDismissed themselves.
		/// </summary>
		void Message_MessageDismissed(object sender, System.EventArgs e)
		{
			MessageDismissedClicked?.Invoke(this, System.EventArgs.Empty);
		}
	}
}
