// Replacement of outside code: what the subsystems of the host program offer one another, written from the
// callers in this repo (005 IWindowCollection, WindowManagerHelper, CommentEditorForm).
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Paratext.SubsystemInterfaces
{
	/// <summary>Windows that scroll together; None scrolls alone.</summary>
	public enum ScrollGroup
	{
		None,
		A,
		B,
		C,
		D,
		E,
	}

	/// <summary>A window of the program's window collection.</summary>
	public interface IParatextWindow
	{
	}

	/// <summary>A window shown modally and then disposed.</summary>
	public interface IModalWindow : IDisposable
	{
		DialogResult ShowModalWindow(IWin32Window owner = null);
	}

	/// <summary>A window shown beside the others.</summary>
	public interface INonModalWindow
	{
		void Show(IWin32Window owner);
	}

	/// <summary>The user's settings other subsystems keep.</summary>
	public interface IParatextUserSettings
	{
		/// <summary>How changes are shown when texts are compared (a DiffChangeStyle name).</summary>
		string CompareChangeStyle { get; }
		void SetCompareChangeStyle(string style);
	}

	/// <summary>
	/// Finds the subsystem that provides a service: the program registers each implementation at start-up,
	/// the others get it by its interface.
	/// </summary>
	public static class DependencyLookup
	{
		private static readonly Dictionary<Type, object> implementations = new Dictionary<Type, object>();

		public static void Register<T>(T implementation) where T : class
		{
			lock (implementations)
				implementations[typeof(T)] = implementation;
		}

		/// <summary>The registered implementation; throws when no subsystem provides the service.</summary>
		public static T Get<T>() where T : class
		{
			lock (implementations)
			{
				if (implementations.TryGetValue(typeof(T), out object implementation))
					return (T)implementation;
			}
			throw new InvalidOperationException("No part of the program provides " + typeof(T).Name + ".");
		}
	}
}
