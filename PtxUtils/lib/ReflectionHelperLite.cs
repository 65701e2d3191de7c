using System;
using System.IO;
using System.Reflection;

namespace Paratext
{
	/// <summary>
	/// Reaches types and members by name through reflection, public or not: for code that must
	/// not reference an assembly directly, and for tests of private members.
	/// </summary>
	public static class ReflectionHelperLite
	{
		private const BindingFlags anyMember = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static;

		/// <summary>
		/// Makes an object of the named type from the assembly file. When the file is not found as
		/// given, it is looked for in fallbackDirectory.
		/// </summary>
		public static object CreateObject(string assemblyPath, string typeName, BindingFlags flags = BindingFlags.Public,
			object[] args = null, string fallbackDirectory = null)
		{
			if (!File.Exists(assemblyPath) && fallbackDirectory != null)
				assemblyPath = Path.Combine(fallbackDirectory, Path.GetFileName(assemblyPath));
			var type = Assembly.LoadFrom(assemblyPath).GetType(typeName, true);
			return Activator.CreateInstance(type, flags | BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic,
				null, args ?? new object[0], null);
		}

		/// <summary>The property's value, or null when the object has no such property.</summary>
		public static object GetPropertyIfExists(object obj, string name)
		{
			return FindProperty(obj, name)?.GetValue(obj);
		}

		public static object GetProperty(object obj, string name)
		{
			return Property(obj, name).GetValue(obj);
		}

		public static void SetProperty(object obj, string name, object value)
		{
			Property(obj, name).SetValue(obj, value);
		}

		public static object GetField(object obj, string name)
		{
			return Field(obj, name).GetValue(obj);
		}

		public static void SetField(object obj, string name, object value)
		{
			Field(obj, name).SetValue(obj, value);
		}

		public static void CallMethod(object obj, string name, params object[] args)
		{
			GetResult(obj, name, args);
		}

		/// <summary>Calls the method and gives its result.</summary>
		public static object GetResult(object obj, string name, params object[] args)
		{
			var method = obj.GetType().GetMethod(name, anyMember);
			if (method == null)
				throw new MissingMethodException(obj.GetType().FullName, name);
			return method.Invoke(method.IsStatic ? null : obj, args);
		}

		private static PropertyInfo FindProperty(object obj, string name) => obj?.GetType().GetProperty(name, anyMember);

		private static PropertyInfo Property(object obj, string name) =>
			FindProperty(obj, name) ?? throw new MissingMemberException(obj.GetType().FullName, name);

		private static FieldInfo Field(object obj, string name) =>
			obj.GetType().GetField(name, anyMember) ?? throw new MissingFieldException(obj.GetType().FullName, name);
	}
}
