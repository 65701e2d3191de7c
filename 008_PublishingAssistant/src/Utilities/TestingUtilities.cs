/*
 * Reads or writes a non-public instance field by name through reflection.
 */
using System;
using System.Reflection;

namespace PublishingAssistant.Utilities
{
	public static class TestingUtilities
	{
		public static void ReflectedSetBool(object o, string field, bool value)
		{
			Type tPicAutomation = o.GetType();
			// Returns null for unknown names and for private fields declared in base classes.
			FieldInfo fIDApp = tPicAutomation.GetField(field, BindingFlags.NonPublic | BindingFlags.Instance);
			fIDApp.SetValue(o, value);
		}
		public static T ReflectedPrivateField<T>(object o, string field)
		{
			Type tPicAutomation = o.GetType();
			FieldInfo fIDApp = tPicAutomation.GetField(field, BindingFlags.NonPublic | BindingFlags.Instance);
			return (T) fIDApp.GetValue(o);
		}
	}
}
