using System.Windows.Forms;
using InDesign;
using IDDocument = InDesign.Document;
using System.Drawing.Imaging;
using JetBrains.Annotations;
using NetLoc;
using System.Windows.Forms.VisualStyles;
#pragma warning disable 108,109

namespace PublishingAssistant
{
	/// <summary>
	/// Provides the needed methods to build up a macro.
	/// Creation of a very BASIC wrapper for an InDesign
	/// </summary>
	///
	///
	#region __Project_CSharp_Program

    using System.Windows.Forms;
    using Microsoft.CSharp;
    using Microsoft.VisualBasic;
	using System.Security.Cryptography;
	using SilUtils;

	#endregion
}
