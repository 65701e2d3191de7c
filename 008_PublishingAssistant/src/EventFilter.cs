namespace PublishingAssistant
{
	using System;
	using System.Collections.Generic;
	using System.IO;
	using System.Linq;
	using System.Runtime.InteropServices;
	using System.Windows.Forms;
	using InDesign;
	using JetBrains.Annotations;
	using Microsoft.Win32;
	using PublishingAssistant.Utilities;
	using Application = System.Windows.Forms.Application;

	public class EventFilter: IMessageFilter
	{
		private readonly uint eventMessage = RegisterEventMessage();

		private Dictionary<string, EventCallback> idEventListeners;
		private List<int> lastWParams = new List<int>();

		private const string MY_J_SCRIPT = "#targetengine session01\r\nevtObjects;";

		[UsedImplicitly]
		public enum IdEventArgs
		{
			[UsedImplicitly] CurTarget = 0,
			[UsedImplicitly] EvtPhase,
			[UsedImplicitly] EvtType,
			[UsedImplicitly] Id,
			[UsedImplicitly] Index,
			[UsedImplicitly] Parent,
			[UsedImplicitly] Target,
			[UsedImplicitly] TimeStamp,
		}

		public delegate void EventCallback(IdEvent idEvent);

		public bool PreFilterMessage(ref Message m)
		{
			// Only the registered "DrateVexPA" message is handled; returning false lets all other
			// messages through.
			if (m.Msg != eventMessage)
				return false;

			var regKey = Registry.CurrentUser.OpenSubKey(@"Software\DrateVex\PA");
			// The message carries only a number; the kind of event is read from the default value
			// of this registry key.
			string mid = regKey.GetValue("").ToString();
			regKey.Close();

			mid = UnEscape(mid);
			int wParam = m.WParam.ToInt32();
			// Recent wParam values are remembered so a repeated notification is handled once.
			if (mid == "idEvt" && !lastWParams.Contains(wParam))
			{
				lastWParams.Add(wParam);
				// When the list passes 10 entries the oldest 5 are dropped, keeping between 6 and
				// 10.
				if (lastWParams.Count > 10)
				{
					lastWParams = lastWParams.Skip(5).ToList();
				}

				var retArr = ObtainScriptObject_ErrorMasked();

				// A failed script read leaves the message unhandled, so other filters may see it.
				if (retArr == null)
					return false;

				var idEvent = new IdEvent(retArr);
				if (idEventListeners.ContainsKey(idEvent.Key))
				{
					idEventListeners[idEvent.Key](idEvent);
				}
			}

			// Returning true consumes the message even when no listener matched.
			return true;
		}

		[DllImport("user32.dll", CharSet = CharSet.Auto, SetLastError = true)]
		private static extern uint RegisterWindowMessage(string lpString);

		// user32 is Windows' own: where it is missing (Mono) no window message relays the host's events,
		// and a number no message has is kept
		private static uint RegisterEventMessage()
		{
			try { return RegisterWindowMessage("DrateVexPA"); }
			catch (Exception e) when (e is EntryPointNotFoundException || e is DllNotFoundException) { return uint.MaxValue; }
		}

		/// <summary>
		/// 'idEvent' is incorrectly detected as being a form (and passed to the RelayEvent)
		/// </summary>
		/// <returns></returns>
		[System.Diagnostics.DebuggerNonUserCode]
		private static object[] ObtainScriptObject_ErrorMasked()
		{
			if (PAGlobal.IDApp == null)
				return null;
			object[] retArr;
			try
			{
				// Runs in the same persistent "session01" engine as the handler script, so it
				// reads the evtObjects array that script filled in.
				retArr = (object[])PAGlobal.IDApp.DoScript(MY_J_SCRIPT, idScriptLanguage.idJavascript);
			}
			catch (COMException exc)
			{
				// Disconnected or busy application states return null instead of throwing.
				if (PAUtilities.ObjectDisconnectedOrNoRPCServer(exc))
					return null;
				if (exc.ErrorCode == 2 && exc.Message.Contains("evtObjects"))
					return null; // Document could be being closed AND owning App is hanging
				if (exc.ErrorCode == 45)
					return null;
				throw;
			}
			return retArr;
		}

		public static string CreateIdEventKey(string objectName, string eventType)
		{
			return objectName + ":" + eventType;
		}

		/// <summary>
		/// Scrap version of RemoveEventListener
		/// See below for better version
		/// </summary>
		/// <param name="eventObj"></param>
		/// <param name="eventKey"></param>
		public void RemoveEventListener(Document eventObj, string eventKey)
		{
		}

		[System.Diagnostics.DebuggerNonUserCode]
		private static void RemoveEventListener_ErrorMasked(string eventKey, Document eventObj)
		{
			try
			{
				eventObj.RemoveEventListener(eventKey, PAGlobal.IdEventHandlerPath);
			}
			catch (COMException exc)
			{
				if (exc.ErrorCode == -2147417848)
					return; // Document could be being closed AND owning App is hanging
				throw;
			}
			catch (InvalidCastException)
			{
				// Can be thrown if eventListener disappears inDesign while doing this?
				// Perhaps just timing?
			}
		}

		public InDesign.EventListener RegisterIdEventListener(Document document, string eventKey, string eventType, EventCallback evHndlr)
		{
			// An existing registration under the same key is replaced rather than duplicated.
			if (idEventListeners.ContainsKey(eventKey))
			{
				document.RemoveEventListener(eventType, PAGlobal.IdEventHandlerPath);
				idEventListeners.Remove(eventKey);
			}
			var retVal = document.AddEventListener(eventType, PAGlobal.IdEventHandlerPath, false);
			// The callback is stored only if the application created the listener; the listener's
			// name is set to the key.
			if (retVal != null)
			{
				retVal.Name = eventKey;
				idEventListeners.Add(eventKey, evHndlr);
				return retVal;
			}

			return null;
		}

		public void InitializeInDesignEventHandler()
		{
			// Event handling needs script version above 3; otherwise no filter is added and the
			// listener dictionary stays null.
			if ((int)IDUtilities.IDScriptVersion > 3) // Only works in CS6+
			{
				Application.AddMessageFilter(this);

				// Do this potentially long activity last so that other timers will have a chance to go off
				// Note that processing 15 adds 1 secs (whereas doc save is quick)
				if (String.IsNullOrEmpty(PAGlobal.IdEventHandlerPath))
				{
					// The handler script is written once per process; it stores event type, target
					// and document full name and then launches RelayEvent.exe, which raises the
					// window message.
					PAGlobal.IdEventHandlerPath = Path.Combine(PathUtilities.WritableDataPath, "IdEventHandler.jsx");
					File.WriteAllText(PAGlobal.IdEventHandlerPath, "#targetengine \"session01\"" +
						"                           \r\n" +
						"                                                    \r\n" +
						"var evtObjects = new Array();                       \r\n" +
						"                                                    \r\n" +
						"main(evt);                                          \r\n" +
						"                                                    \r\n" +
						"function main(myEvent){                             \r\n" +
						"   evtObjects[0] = myEvent.eventType;               \r\n" +
						"   evtObjects[1] = myEvent.target.toString();       \r\n" +
						"   evtObjects[2] = myEvent.currentTarget.fullName;  \r\n" +
						"   var relayEventPath = '" +
						Path.Combine(PathUtilities.AppPath.Replace(".Tests", ""), "RelayEvent.exe';")
							.Replace("\\", "\\\\")
							+ "\r\n" +
						"   var f = new File(relayEventPath);                \r\n" +
						"   f.execute();                                     \r\n" +
						"}                                                   \r\n"
					);
				}

				// A non-null dictionary marks the handler as active; DisableInDesignEventHandler
				// relies on it.
				idEventListeners = new Dictionary<string, EventCallback>();
			}
		}

		public void DisableInDesignEventHandler()
		{
			if (idEventListeners != null)
			{
				Application.RemoveMessageFilter(this);

				idEventListeners = null;
			}
		}

		~EventFilter()
		{
			DisableInDesignEventHandler();
		}

		private static string UnEscape(string s)
		{
			return s.Replace("%20", " ");
		}
	}

	public class IdEvent
	{
		public readonly string EventType;
		public readonly string TargetType;
		public readonly string Key;

		public IdEvent(object[] idEvtObj)
		{
			EventType = idEvtObj[0].ToString();
			TargetType = idEvtObj[1].ToString();
			string eventSource = idEvtObj[2].ToString();
			// Matches CreateIdEventKey: document full name, a colon, and the event type.
			Key = eventSource + ":" + EventType;
		}
	}
}
