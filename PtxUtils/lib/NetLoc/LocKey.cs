using System;
using System.Globalization;

namespace NetLoc
{
	/// <summary>
	/// Identifies one localizable string: the path it is stored under in a language file and the
	/// English text that is used when a language has no entry for it.
	/// </summary>
	public class LocKey
	{
		public LocKey(string path, string defaultValue)
		{
			Path = path;
			DefaultValue = defaultValue;
		}

		public string Path { get; }

		public string DefaultValue { get; }

		public override string ToString() => Path + "=" + DefaultValue;

		public override bool Equals(object obj) => obj is LocKey other && other.Path == Path && other.DefaultValue == DefaultValue;

		public override int GetHashCode() => (Path ?? "").GetHashCode() ^ (DefaultValue ?? "").GetHashCode();
	}

	/// <summary>
	/// Something that refreshes its localized text when the user interface language changes.
	/// </summary>
	public abstract class LocUpdater
	{
		/// <summary>False once the object that this updater refreshes is gone.</summary>
		public abstract bool IsAlive { get; }

		public abstract void Update(Localizer localizer);
	}

	/// <summary>
	/// Runs an action on an object each time the language changes; the object is held weakly so
	/// that registering does not keep it alive.
	/// </summary>
	public class ActionLocUpdater<T> : LocUpdater where T : class
	{
		private readonly WeakReference<T> target;
		private readonly Action<T, Localizer> action;

		public ActionLocUpdater(T target, Action<T, Localizer> action)
		{
			this.target = new WeakReference<T>(target);
			this.action = action;
		}

		public override bool IsAlive => target.TryGetTarget(out _);

		public override void Update(Localizer localizer)
		{
			if (target.TryGetTarget(out T obj))
				action(obj, localizer);
		}
	}

	/// <summary>
	/// Runs an action each time the language changes, for as long as it is registered.
	/// </summary>
	public class SimpleLocUpdater : LocUpdater
	{
		private readonly Action<Localizer> action;

		public SimpleLocUpdater(Action<Localizer> action)
		{
			this.action = action;
		}

		public override bool IsAlive => true;

		public override void Update(Localizer localizer) => action(localizer);
	}

	/// <summary>
	/// Marks a class, enum or property whose texts are localized (found by the key finder).
	/// </summary>
	[AttributeUsage(AttributeTargets.Class | AttributeTargets.Enum | AttributeTargets.Property | AttributeTargets.Field | AttributeTargets.Struct)]
	public class LocalizeAttribute : Attribute
	{
	}

	public class ControlLocalizedEventArgs : EventArgs
	{
		public ControlLocalizedEventArgs(System.Windows.Forms.Control control)
		{
			Control = control;
		}

		public System.Windows.Forms.Control Control { get; }
	}

	/// <summary>
	/// String extensions that localize their own text through Localizer.Default.
	/// </summary>
	public static class LocalizeExtensions
	{
		public static string Localize(this string text) => Localizer.Str(text);

		public static string Loc(this string text) => Localizer.Str(text);

		/// <summary>Fills the placeholders of an already localized format text.</summary>
		public static string LocFormat(this string localizedFormat, params object[] args) =>
			string.Format(CultureInfo.CurrentCulture, localizedFormat, args);
	}
}

namespace PtxUtils
{
	public static class LocCurrentExtensions
	{
		/// <summary>The text in the current user interface language (as Localize does).</summary>
		public static string LocCurrent(this string text) => NetLoc.Localizer.Str(text);
	}
}
