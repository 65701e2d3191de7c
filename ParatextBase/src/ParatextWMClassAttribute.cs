using System;

namespace Paratext.Base
{
	/// <summary>
	/// Marks a form whose window belongs to the program's window class, so a Linux desktop
	/// groups it with the program's other windows.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class, Inherited = false)]
	public sealed class ParatextWMClassAttribute : Attribute
	{
	}
}
