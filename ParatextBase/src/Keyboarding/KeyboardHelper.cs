using System;
using System.Linq;
using Adaptor;
using quavitra;
using PtxUtils;
using PtxUtils.Extensions;
using SIL.Keyboarding;
using SIL.Windows.Forms.Keyboarding;
using Paratext.Base.SharedSettings;
using Paratext.Data;
using Paratext.FormattedEditor;
using System.Windows.Forms;

namespace Paratext.Base.Keyboarding
{
	public abstract class KeyboardHelper : IDisposable
	{
		private readonly string projectKey;

		private static IKeyboardDefinition defaultKeyboard;
		private static readonly SerializableDictionary<string, string> projectKeyboards;

		static KeyboardHelper()
		{
			// Keys are either a project GUID or a GUID followed by ":Notes". Keys of 20 characters
			// or fewer are treated as old-style keys that hold a project name, and they are
			// rewritten in place before any helper reads the map.
			projectKeyboards = Settings.Default.ProjectKeyboards.FromXmlString<SerializableDictionary<string, string>>();
			// scan for simple keys that need to be updated to include project GUID
			var badKeys = projectKeyboards.Where(kvp => kvp.Key.Length <= 20).ToList();
			// When nothing needs migrating, settings are not rewritten, so a normal startup does
			// no save.
			if (badKeys.Count == 0)
				return;
			foreach (var badKeyValue in badKeys)
			{
				// The old key is always removed, even when no project matches it, so an entry for
				// a missing project is dropped instead of being migrated.
				projectKeyboards.Remove(badKeyValue.Key);
				var key = badKeyValue.Key.Split(':');
				var scrText = ScrTextCollection.Find(key[0]);
				if (scrText != null)
				{
					// A key with no colon becomes the bare GUID, and "name:Notes" becomes
					// "GUID:Notes", which keeps the suffix that separates the notes keyboard from
					// the project keyboard.
					var newKey = key.Length == 1 ? scrText.Guid.ToString() : scrText.Guid + ":" + key[1];
					projectKeyboards[newKey] = badKeyValue.Value;
				}
			}
			Settings.Default.ProjectKeyboards = projectKeyboards.ToXmlString();
			Settings.Default.SafeSave();
		}

		private KeyboardHelper(string projectKey)
		{
			this.projectKey = projectKey;
		}

		/// <summary>
		/// We need to keep track of this so that it can always be reactivated after we lose and regain control of the keyboard.
		/// </summary>
		public static IKeyboardDefinition LastActiveKeyboard { get; private set; }

		/// <summary>
		/// A helper made without a project has a null key, so this property only works for helpers
		/// created with a project.
		/// </summary>
		public HexId ScrTextId => HexId.FromStr(projectKey.Replace(":Notes", ""));

		public static KeyboardHelper Create(object obj, ScrText scrText)
		{
			return Create(obj, scrText, forNotes: false);
		}

		public static KeyboardHelper Create(object obj, ScrText scrText, bool forNotes)
		{
			string projectKey = null;
			if (scrText != null)
				projectKey = forNotes ? scrText.Guid + ":Notes" : scrText.Guid.ToString();
			// Order matters: FormattedEditorControl is tested before the general Control case, and
			// the more specific checks come first so that the general Control handler only catches
			// what nothing else handles.
			if (obj is FormattedEditorControl)
				return new FormattedEditorControlKeyboardHelper((FormattedEditorControl) obj, projectKey);
			if (obj is IHtmlEditorAdaptor)
				return new HtmlEditorAdaptorKeyboardHelper((IHtmlEditorAdaptor) obj, projectKey);
			if (obj is ToolStripTextBox)
				return new ToolStripTextBoxKeyboardHelper((ToolStripTextBox) obj, projectKey);
			if (obj is HtmlBaseControl)
				return new HtmlEditorAdaptorKeyboardHelper(((HtmlBaseControl) obj).HtmlEditor, projectKey);
			if (obj is Control)
				return new ControlKeyboardHelper((Control) obj, projectKey);
			// A null obj reaches this line and throws NullReferenceException from GetType instead
			// of ArgumentException.
			throw new ArgumentException("Unable to create a KeyboardHelper for the type " + obj.GetType());
		}

		/// <summary>
		/// Initialize switching between programmatic default keyboards by Paratext and keyboards as set by the user
		/// via the keyboard button in the status bar.
		/// </summary>
		public static void Initialize()
		{
			if (Platform.IsLinux)
				return; // keyboarding isn't yet implemented on mono/linux
			KeyboardController.Initialize();
			defaultKeyboard = Keyboard.Controller.DefaultKeyboard;
			// Read-only edit handling uses this to drop an IME keyboard. It does nothing until
			// Initialize has set the default.
			ReadOnlyEditHandler.DeactiveIMEKeyboard = () => defaultKeyboard?.Activate();
		}

		/// <summary>
		/// Release the keyboarding controller.
		/// </summary>
		public static void Shutdown()
		{
			ActivateKeyboard(defaultKeyboard);
			KeyboardController.Shutdown();
		}

		public static event Action<ScrText, bool>KeyboardAssociationChanged;
		public static void Associate(ScrText scrText, IKeyboardDefinition keyboard, bool isForNotes)
		{
			var projectKey = isForNotes ? scrText.Guid + ":Notes" : scrText.Guid.ToString();
			projectKeyboards.TryGetValue(projectKey, out var oldKeyboardId);
			// Both sides null means there was no entry and none is wanted, so settings are not
			// saved and listeners are not told.
			if (oldKeyboardId == keyboard?.Id)
				return;

			if (keyboard == null)
				projectKeyboards.Remove(projectKey);
			else
				projectKeyboards[projectKey] = keyboard.Id;

			Settings.Default.ProjectKeyboards = projectKeyboards.ToXmlString();
			Settings.Default.SafeSave();

			// Listeners are told only after the new choice has been saved.
			KeyboardAssociationChanged?.Invoke(scrText, isForNotes);
		}

		public void ActivateKeyboard()
		{
			ActivateKeyboard(GetKeyboardInternal(projectKey));
		}
		
		public static IKeyboardDefinition GetKeyboard(ScrText scrText, bool useNotesKeyboard)
		{
			if (scrText?.Guid == null)
				return defaultKeyboard;
			return GetKeyboardInternal(useNotesKeyboard ? scrText.Guid + ":Notes" : scrText.Guid.ToString());
		}

		public static void ActivateDefaultKeyboard(ScrText scrText = null)
		{
			if (Platform.IsLinux)
				return; // keyboarding isn't yet implemented on mono/linux
			var keyboard = GetKeyboard(scrText, false);
			// The default keyboard is activated only when the project resolves to some keyboard. A
			// project whose stored keyboard is missing leaves the current keyboard as it is.
			if (keyboard != null && defaultKeyboard != null)
				ActivateKeyboard(defaultKeyboard);
		}

		/// <summary>
		/// Activate the given keyboard. This is given out set of default paratext keyboards unless the user has
		/// requested otherwise
		/// </summary>
		/// <param name="keyboard">keyboard to activate. Use null to activate the current keyboard</param>
		public static void ActivateKeyboard(IKeyboardDefinition keyboard)
		{
			if (Platform.IsLinux)
				return; // keyboarding isn't yet implemented on mono/linux
			if (keyboard == null)
				return; // No change, so don't bother changing prevailing keyboard
			// This is recorded before activation, so it holds the requested keyboard even when the
			// activation below fails.
			LastActiveKeyboard = keyboard;
			// When a word is being deleted after a keyboard change then sometimes an exception occurs here
			// we'll just ignore it in that case as it doesn't actually affect function
			ErrorUtils.IgnoreErrors(
				"Keyboard activation can fail",
				() =>
				{
					// The default keyboard goes through the controller instead of calling Activate
					// on itself.
					if (keyboard.Equals(defaultKeyboard))
					{
						Keyboard.Controller.ActivateDefaultKeyboard();
						return;
					}
					keyboard.Activate();
				});
		}

	    public static IKeyboardDefinition GetKeyboardInternal(string projectName)
		{
		    // A null or empty key means the helper has no project, so it uses the default
		    // keyboard. A project with no stored choice returns null, and null makes
		    // ActivateKeyboard leave the current keyboard active.
		    if (string.IsNullOrEmpty(projectName))
				return defaultKeyboard;

			projectKeyboards.TryGetValue(projectName, out var keyboardId);
			if (keyboardId == null)
				return null;
			var keyboard = Keyboard.Controller.GetKeyboard(keyboardId);
			// A stored ID that no installed keyboard matches resolves to NullKeyboard, and that
			// case is treated the same as having no choice.
			if (keyboard.Equals(KeyboardController.NullKeyboard))
				return null;

			return keyboard;
		}

		private class ToolStripTextBoxKeyboardHelper : KeyboardHelper
		{
			private readonly ToolStripTextBox item;

			public ToolStripTextBoxKeyboardHelper(ToolStripTextBox item, string projectKey)
				: base(projectKey)
			{
				this.item = item;
				item.GotFocus += item_GotFocus;
				item.Disposed += item_Dispose;
			}

			private void item_GotFocus(object sender, EventArgs e)
			{
				ActivateKeyboard();
			}

			private void item_Dispose(object sender, EventArgs e)
			{
				// Disposing the item unhooks the helper, so the item's events do not keep a
				// reference to it.
				Dispose();
			}

			public override void Dispose()
			{
				item.GotFocus -= item_GotFocus;
				item.Disposed -= item_Dispose;
			}
		}

		private class HtmlEditorAdaptorKeyboardHelper : KeyboardHelper
		{
			private readonly IHtmlEditorAdaptor adaptor;

			public HtmlEditorAdaptorKeyboardHelper(IHtmlEditorAdaptor adaptor, string projectKey)
				: base(projectKey)
			{
				this.adaptor = adaptor;
				adaptor.HtmlEvent += adaptor_HtmlEvent;
				((Control)adaptor).Disposed += HtmlEditorAdaptorKeyboardHelper_Disposed;
			}

			private void HtmlEditorAdaptorKeyboardHelper_Disposed(object sender, EventArgs e)
			{
				Dispose();
			}

			protected virtual void adaptor_HtmlEvent(object s, HtmlEventArgs e)
			{
				// Only focusin switches keyboards. Other HTML events pass through without any
				// effect.
				if (e.Event.EventType == "focusin")
					ActivateKeyboard();
			}

			public override void Dispose()
			{
				adaptor.HtmlEvent -= adaptor_HtmlEvent;
				((Control)adaptor).Disposed -= HtmlEditorAdaptorKeyboardHelper_Disposed;
			}
		}

		private class FormattedEditorControlKeyboardHelper : HtmlEditorAdaptorKeyboardHelper
		{
			/// <summary>
			/// Set to true when the control is reformatting its text. This usually changes the focus, which would
			/// otherwise activate the normal keyboard. If a keyboard had been setup to accept a complex script then
			/// for example, an Ethiopic control keyboard might cause the interpreter in Zwj mode to produce ligatures
			/// instead of separate consonants and Vowel characters and change the text.
			/// </summary>
			private bool inReformat;

			public FormattedEditorControlKeyboardHelper(FormattedEditorControl control, string projectKey)
				: base(control.HtmlEditor, projectKey)
			{
				control.BeforeReformat += control_BeforeReformat;
				control.AfterReformat += control_AfterReformat;
			}

			private void control_BeforeReformat(object sender, EventArgs e)
			{
				inReformat = true;
			}

			private void control_AfterReformat(object sender, EventArgs e)
			{
				inReformat = false;
			}

			protected override void adaptor_HtmlEvent(object s, HtmlEventArgs e)
			{
				// Focus events fired while reformatting are ignored, so the keyboard stays as it
				// was during a reformat.
				if (inReformat)
					return;
				base.adaptor_HtmlEvent(s, e);
			}
		}

		private class ControlKeyboardHelper : KeyboardHelper
		{
			private readonly Control control;

			public ControlKeyboardHelper(Control control, string projectKey)
				: base(projectKey)
			{
				this.control = control;
				this.control.GotFocus += control_GotFocus;
				this.control.Disposed += control_Disposed;
			}

			private void control_GotFocus(object sender, EventArgs e)
			{
				ActivateKeyboard();
			}

			private void control_Disposed(object sender, EventArgs e)
			{
				Dispose();
			}

			public override void Dispose()
			{
				control.GotFocus -= control_GotFocus;
				control.Disposed -= control_Disposed;
			}
		}

		public abstract void Dispose();
	}
}
