/*
 * Typed wrappers over an InDesign Document's COM properties, casting loosely typed results such as
 * the selection, undo history and active layer to concrete types. It also resets the ruler origin,
 * reads the undo history as strings, and finds or creates object styles by name.
 * GetOrCreateObjectStyle looks a style up with GetObjectStyle and calls CreateObjectStyle and the
 * configure callback only when none exists, so an existing style is returned unchanged.
 */
using InDesign;
using NetLoc;
using System;
using System.Collections.Generic;
using System.Linq;

namespace PublishingAssistant.Extensions
{
    public static class IDDocumentExtensions
    {
        /// <summary>
        /// ActiveDocument.FullName fails if the file was newly created so it is not saved, even if it exists on disk.
        /// In either case this property will return the full path. Please do not call this on unsaved (unemerged) documents!
        /// </summary>
        public static string IDFullName(this Document o) => o.Saved ? o.FullName : System.IO.Path.Combine(o.FilePath, o.Name);

        public static Objects IDSelection(this Document o) => (Objects)o.Selection;

        public static void IDSetZeroPoint(this InDesign.Document o)
        {
            // The zero point comes back as an object array; the write is skipped when it already
            // holds (0, 0), so an unchanged document is not assigned to.
            object[] zp = (object[])o.ZeroPoint;
            if (zp.Length == 2 && (double)zp[0] == 0 && (double)zp[1] == 0) return;
            o.ZeroPoint = new object[2] { 0, 0 };
        }

        public static string[] IDUndoHistory(this Document o) => ((object[])o.UndoHistory).Cast<string>().ToArray();
        /// <summary>
        /// Takes the first entry of the undo history; Linq's First throws InvalidOperationException
        /// when the history is empty.
        /// </summary>
        public static string IDLatestHistoryEntry(this Document o) => (string)((object[])o.UndoHistory).First();

        public static IEnumerable<string> IDLatestHistory(this Document o, int keepCount)
        {
            int howMuchHistoryExists = o.IDUndoHistoryLength();
            // Clamps keepCount to the history length; for example 3 entries with keepCount 10
            // gives 3, and a negative keepCount makes Take return nothing.
            int actualKeepCount = Math.Min(howMuchHistoryExists, keepCount);
            return ((object[])o.UndoHistory).Cast<string>().Take(actualKeepCount);
        }

        public static int IDUndoHistoryLength(this Document o) => ((object[])o.UndoHistory).Length;

        public static double IDPageWidth(this DocumentPreference o) => (double)o.PageWidth;

        public static Layer IDActiveLayer(this Document o) => (Layer)o.ActiveLayer;

        public static List<ParagraphStyle> IDAllParagraphStyles(this Document o)
        {
            var result = new List<ParagraphStyle>();
            // Copies the collection into a typed list through IDToList, casting every item to
            // ParagraphStyle.
            foreach (var i in o.AllParagraphStyles.IDToList())
                result.Add((ParagraphStyle)i);
            return result;
        }

        public static ObjectStyle GetOrCreateObjectStyle(this Document document, string styleName, Func<ObjectStyle, ObjectStyle> configure, string basedOnStyleName = null)
        {
            var objectStyle = document.GetObjectStyle(styleName);
            if (objectStyle == null)
            {
                objectStyle = document.CreateObjectStyle(styleName, basedOnStyleName);
                // The callback runs only for a newly created style, and its return value is what
                // the caller gets; a null callback returns the new style as it is.
                return configure != null ? configure(objectStyle) : objectStyle;
            }
            return objectStyle;
        }

        public static ObjectStyle GetObjectStyle(this Document document, string styleName) =>
            document.ObjectStyles.IDItemOrNull(styleName);

        public static ObjectStyle CreateObjectStyle(this Document document, string styleName, string basedOnStyleName = null)
        {
            // The style is added and named before the based-on check, so when the base is missing
            // the exception is thrown after the new style is already in the document.
            var objectStyle = document.ObjectStyles.Add();
            objectStyle.Name = styleName;
            if (basedOnStyleName != null)
            {
                if (document.GetObjectStyle(basedOnStyleName) != null)
                    objectStyle.BasedOn = basedOnStyleName;
                else
                {
                    // The localized template is formatted with both names for the second exception
                    // argument, while the plain English message goes in the first.
                    var messageL = Localizer.Str("Cannot base object style {0} on object style {1}: {1} does not exist");
                    var message = $"Cannot base object style {styleName} on object style {basedOnStyleName}: {basedOnStyleName} does not exist";

                    throw new InvalidPADataException(message, string.Format(messageL, styleName, basedOnStyleName));
                }
            }
            return objectStyle;
        }
    }
}
