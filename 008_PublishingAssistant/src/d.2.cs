/*
 * Turns a dynamically typed InDesign object into one specific interop type, such as Documents,
 * Font or EventListeners, so that callers get compile-time member access. Each method passes its
 * argument to Unwrap and casts the result to its own return type. Because the class is partial and
 * static, Unwrap and more accessors of this kind can sit in other parts of it. The JetBrains
 * attribute marks each accessor as used even when no caller is visible.
 */
using System.Windows.Forms;
using InDesign;
using IDDocument = InDesign.Document;
using System.Drawing.Imaging;
using System.Drawing;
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
	using IDApplication = PublishingAssistant.InDesignLDApp.IDApplication;
	using SilUtils;

    #endregion

	/// <summary>
	/// Provides the needed methods to build up a macro.
	/// Creation of a very BASIC wrapper for an InDesign
	/// </summary>
	///

    #region __Project_CSharp_Program

	internal static partial class d
	{

        /// <summary>
        /// The argument is dynamic, so the call to Unwrap is bound at run time. The explicit cast
        /// then fixes the static type, and a result of any other type fails only when the code
        /// runs.
        /// </summary>
        [UsedImplicitly()]
        public static Documents d7s(dynamic o) { return (Documents)Unwrap(o); }

        [UsedImplicitly()]
        public static DocumentPreference d16e(dynamic o) { return (DocumentPreference)Unwrap(o); }

        [UsedImplicitly()]
        public static DocumentPreset d12t(dynamic o) { return (DocumentPreset)Unwrap(o); }

        [UsedImplicitly()]
        public static DocumentPresets d13s(dynamic o) { return (DocumentPresets)Unwrap(o); }

        [UsedImplicitly()]
        public static EPS eps(dynamic o) { return (EPS)Unwrap(o); }

        [UsedImplicitly()]
        public static Event e3t(dynamic o) { return (Event)Unwrap(o); }

        [UsedImplicitly()]
        public static Events e4s(dynamic o) { return (Events)Unwrap(o); }

        [UsedImplicitly()]
        public static EventListener e11r(dynamic o) { return (EventListener)Unwrap(o); }

        [UsedImplicitly()]
        public static EventListeners e12s(dynamic o) { return (EventListeners)Unwrap(o); }

        [UsedImplicitly()]
        public static FindChangeTextOption f18n(dynamic o) { return (FindChangeTextOption)Unwrap(o); }

        /// <summary>
        /// The name is qualified as InDesign.Font because System.Drawing, also imported here, has
        /// its own Font type, and the bare name would be ambiguous.
        /// </summary>
        [UsedImplicitly()]
        public static InDesign.Font f2t(dynamic o) { return (InDesign.Font)Unwrap(o); }

        [UsedImplicitly()]
        public static Fonts f3s(dynamic o) { return (Fonts)Unwrap(o); }

        [UsedImplicitly()]
        public static Graphic g5c(dynamic o) { return (Graphic)Unwrap(o); }

        /// <summary>
        /// This is qualified as InDesign.Graphics for the same reason, since System.Drawing also
        /// defines a Graphics type.
        /// </summary>
        [UsedImplicitly()]
        public static InDesign.Graphics g6s(dynamic o) { return (InDesign.Graphics)Unwrap(o); }
	}
	#endregion
}
