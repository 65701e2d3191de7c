using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Reflection.Emit;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;

namespace NetLoc
{
	/// <summary>
	/// Looks up the user interface texts in the current language. The program installs its
	/// localizer as Default; with none installed every text stays the English one it is given.
	/// A text's path is the full name of the class that asks for it, a dot and the English text.
	/// </summary>
	public abstract class Localizer
	{
		public static Localizer Default { get; set; }

		public abstract event EventHandler LanguageChanged;

		public abstract event EventHandler<ControlLocalizedEventArgs> ControlLocalized;

		public abstract string LanguageId { get; set; }

		public abstract LocLanguage LocLanguage { get; }

		/// <summary>The text for the key in the current language (its default when missing).</summary>
		public abstract string this[LocKey key] { get; }

		public abstract void RegisterLocUpdater(LocUpdater locUpdater);

		public abstract void RegisterAndUpdateLocUpdater(LocUpdater locUpdater);

		public abstract void UnregisterLocUpdater(LocUpdater locUpdater);

		/// <summary>True when the current user interface language is written right to left.</summary>
		public static bool RightToLeft
		{
			get
			{
				var loc = Default;
				if (loc == null)
					return false;
				if (loc.LocLanguage?.RightToLeft == true)
					return true;
				try
				{
					return !string.IsNullOrEmpty(loc.LanguageId) && CultureInfo.GetCultureInfo(loc.LanguageId).TextInfo.IsRightToLeft;
				}
				catch (CultureNotFoundException)
				{
					return false;
				}
			}
		}

		/// <summary>
		/// Localizes an English text. The key, when given, is the path the text is stored under;
		/// otherwise the path is made from the calling class and the text. The comment and context
		/// are for translators only.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static string Str(string defaultValue, string key = "", string comment = "", string context = "")
		{
			if (defaultValue == null)
				return null;
			if (Default == null)
				return defaultValue;
			string path = string.IsNullOrEmpty(key) ? MakePath(CallerType(), defaultValue) : key;
			return Default[new LocKey(path, defaultValue)];
		}

		public static string Str(LocKey key)
		{
			return Default == null ? key.DefaultValue : Default[key];
		}

		/// <summary>The key of an enum value: the enum's full name and the value's name.</summary>
		public static LocKey EnumToLok(Enum value)
		{
			return new LocKey(value.GetType().FullName + "." + value, value.ToString());
		}

		/// <summary>
		/// All keys that the loaded assemblies ask for: each Str (or Localize/Loc) call whose
		/// English text is a literal, and the values of each enum marked [Localize].
		/// </summary>
		public static List<LocKey> FindAllLocKeys()
		{
			return FindAllLocKeysInNamespaces(new[] { "*" });
		}

		/// <summary>
		/// The keys of FindAllLocKeys whose class lies in a namespace matching one of the patterns
		/// ('*' matches any run of characters).
		/// </summary>
		public static List<LocKey> FindAllLocKeysInNamespaces(IEnumerable<string> namespacePatterns)
		{
			var regexes = namespacePatterns.Select(p => new Regex("^" + Regex.Escape(p).Replace(@"\*", ".*") + "$")).ToList();
			var keys = new List<LocKey>();
			var seen = new HashSet<string>();
			foreach (var assembly in AppDomain.CurrentDomain.GetAssemblies())
			{
				if (assembly.IsDynamic || assembly.GlobalAssemblyCache)
					continue;
				foreach (var type in GetTypes(assembly))
				{
					var outer = OuterType(type);
					if (!regexes.Any(r => r.IsMatch(outer.Namespace ?? "")))
						continue;
					foreach (var key in KeysOfType(type, outer))
						if (seen.Add(key.Path))
							keys.Add(key);
				}
			}
			return keys;
		}

		internal static string MakePath(Type type, string text)
		{
			return (type == null ? "" : OuterType(type).FullName + ".") + text;
		}

		private static Type CallerType()
		{
			var frames = new StackTrace(2, false).GetFrames() ?? new StackFrame[0];
			foreach (var frame in frames)
			{
				var type = frame.GetMethod()?.DeclaringType;
				if (type != null && type != typeof(Localizer) && !IsLocalizingExtension(type))
					return type;
			}
			return null;
		}

		/// <summary>The classes of the string extensions that localize their own text.</summary>
		private static bool IsLocalizingExtension(Type type) =>
			type == typeof(LocalizeExtensions) || type == typeof(PtxUtils.LocCurrentExtensions);

		private static Type OuterType(Type type)
		{
			while (type.DeclaringType != null)
				type = type.DeclaringType;
			return type;
		}

		private static IEnumerable<Type> GetTypes(Assembly assembly)
		{
			try
			{
				return assembly.GetTypes();
			}
			catch (ReflectionTypeLoadException e)
			{
				return e.Types.Where(t => t != null);
			}
			catch (Exception)
			{
				return new Type[0];
			}
		}

		private static IEnumerable<LocKey> KeysOfType(Type type, Type outer)
		{
			if (type.IsEnum && type.IsDefined(typeof(LocalizeAttribute), false))
			{
				foreach (Enum value in Enum.GetValues(type))
					yield return EnumToLok(value);
			}
			const BindingFlags all = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static | BindingFlags.DeclaredOnly;
			IEnumerable<MethodBase> methods;
			try
			{
				methods = type.GetMethods(all).Cast<MethodBase>().Concat(type.GetConstructors(all)).ToList();
			}
			catch (Exception)
			{
				yield break;
			}
			foreach (var method in methods)
				foreach (var text in LiteralStrCalls(method))
					yield return new LocKey(MakePath(outer, text), text);
		}

		private static Dictionary<short, OpCode> opCodes;

		/// <summary>
		/// The English texts of the Str calls in a method body whose arguments are all string
		/// literals (loaded by ldstr right before the call).
		/// </summary>
		private static IEnumerable<string> LiteralStrCalls(MethodBase method)
		{
			byte[] il;
			try
			{
				il = method.GetMethodBody()?.GetILAsByteArray();
			}
			catch (Exception)
			{
				il = null;
			}
			if (il == null)
				yield break;
			if (opCodes == null)
				opCodes = typeof(OpCodes).GetFields(BindingFlags.Public | BindingFlags.Static)
					.Select(f => (OpCode)f.GetValue(null)).ToDictionary(o => o.Value);
			var literals = new List<string>();
			int pos = 0;
			while (pos < il.Length)
			{
				short value = il[pos] == 0xFE && pos + 1 < il.Length ? (short)(0xFE00 | il[pos + 1]) : il[pos];
				if (!opCodes.TryGetValue(value, out OpCode op))
					yield break;
				pos += op.Size;
				int operand = pos + 4 <= il.Length ? BitConverter.ToInt32(il, pos) : 0;
				if (op == OpCodes.Ldstr)
				{
					string s = null;
					try { s = method.Module.ResolveString(operand); } catch (Exception) { }
					literals.Add(s);
				}
				else
				{
					if (op == OpCodes.Call)
					{
						MethodBase called = null;
						try { called = method.Module.ResolveMethod(operand); } catch (Exception) { }
						if (called != null && (called.Name == "Str" && called.DeclaringType == typeof(Localizer) ||
							IsLocalizingExtension(called.DeclaringType)))
						{
							int count = called.GetParameters().Length;
							if (count > 0 && literals.Count >= count && called.GetParameters().All(p => p.ParameterType == typeof(string)))
							{
								string text = literals[literals.Count - count];
								if (!string.IsNullOrEmpty(text))
									yield return text;
							}
						}
					}
					literals.Clear();
				}
				pos += OperandSize(op, il, pos);
			}
		}

		private static int OperandSize(OpCode op, byte[] il, int pos)
		{
			switch (op.OperandType)
			{
				case OperandType.InlineNone: return 0;
				case OperandType.ShortInlineBrTarget:
				case OperandType.ShortInlineI:
				case OperandType.ShortInlineVar: return 1;
				case OperandType.InlineVar: return 2;
				case OperandType.InlineI8:
				case OperandType.InlineR: return 8;
				case OperandType.InlineSwitch: return 4 + 4 * BitConverter.ToInt32(il, pos);
				default: return 4;
			}
		}
	}
}
