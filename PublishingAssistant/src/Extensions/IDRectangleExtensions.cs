/*
 * Extensions over InDesign rectangles and text frames that read and write geometric bounds, clear
 * a text frame's overrides, and place an image file into a rectangle. PlaceImageFile does the most
 * work: it places the file, returns the first placed item, and turns the failures it recognises
 * into InvalidPADataException with both a plain and a localized message. COM errors it does not
 * recognise are logged and rethrown unchanged.
 */
using System;
using System.Runtime.InteropServices;
using InDesign;
using PtxUtils;
using NetLoc;
using PublishingAssistant.Geometry;
using PublishingAssistant.Utilities;

namespace PublishingAssistant.Extensions
{
	public static class IDRectangleExtensions
	{
		/// <summary>
		/// Each call reads the whole bounds array from InDesign again and then returns the element
		/// at position direction.
		/// </summary>
		public static double IDGeometricBound(this Rectangle o, int direction)
		{
			return o.IDGeometricBounds()[direction];
		}

		public static double[] IDGeometricBounds(this Rectangle o)
		{
			return (double[])IDClassUtilities.DoubleArray(o.GeometricBounds);
		}

		public static Bounds GetBounds(this Rectangle o)
		{
			return Bounds.FromIDBounds(o.IDGeometricBounds());
		}

		/// <summary>
		/// The array from Bounds.ToArray is written straight to GeometricBounds, so GetBounds and
		/// SetBounds go through the Bounds type in both directions.
		/// </summary>
		public static void SetBounds(this Rectangle o, Bounds bounds)
		{
			o.GeometricBounds = bounds.ToArray();
		}

		/// <summary>
		/// Clear out any overrides on this frame.
		/// </summary>
		public static void ClearOverrides(this TextFrame o)
		{
			// The frame keeps the same style; its own applied object style is applied again
			// through IDO to clear the overrides.
			IDO.ApplyObjectStyle(o, o.AppliedObjectStyle, true, false);
		}

		/// <summary>
		/// The returned value is the first item of the place result, never a Story. Placed text,
		/// recognised COM error codes and user cancellation become exceptions of this application.
		/// </summary>
		public static object PlaceImageFile(this Rectangle rectangle, string fileName)
		{
			object place;
			try
			{
				// Setting place to null is needed because C# does not count the assignment inside
				// the lambda, and place is read after the call.
				place = null;
				// This may change the overset state of rectangles. Ignore any warning thrown.
				IDWarningUtilities.RunWithIDWarning(
					() => place = rectangle.Place(fileName, false)
				);
				object item = IDO.FirstItem(place);
				// InDesign will refuse to place a file containing just characters and will instead insert a text story
				// thinking it is text.
				// We want to catch this instance and notify the user - an image has to contain an image!
				if (item is Story)
				{
					// Each message comes in two forms: bareMsg is English text, and loc is the
					// same text with a {0} placeholder, localized and then filled with fileName.
					// The two texts must be kept in step.
					string bareMsg = $"{fileName} does not contain an illustration; it contains text. Try downloading it again.";
					string loc = Localizer.Str("{0} does not contain an illustration; it contains text. Try downloading it again.")
						.LocFormat(fileName);
					throw new InvalidPADataException(bareMsg, loc);
				}
				return item;
			}
			catch (COMException e)
			{
				if (e.ErrorCode == 37382 || e.ErrorCode == 10753)
				{
					string bareMsg = $"InDesign could not read {fileName}."
						+  " Try opening and saving it with a graphics editor."
						+ " If this is a TIFF file it should not be compressed.";
					string loc = Localizer.Str("InDesign could not read {0}."
						+ " Try opening and saving it with a graphics editor."
						+ " If this is a TIFF file it should not be compressed.").LocFormat(fileName);
					throw new InvalidPADataException(bareMsg, loc);
				}
				if (e.ErrorCode == 5890)
				{
					string bareMsg = $"InDesign could not read {fileName}."
						+ " The image may be damaged or incompatible."
						+ " Try saving the image with different settings.";
					string loc = Localizer.Str("InDesign could not read {0}."
						+ " The image may be damaged or incompatible."
						+ " Try saving the image with different settings.").LocFormat(fileName);
					throw new InvalidPADataException(bareMsg, loc);
				}
				if (e.ErrorCode == 29441)
				{
					string bareMsg = $"InDesign tried to place {fileName} but doesn't know how to" 
						+ " place a file of this type.";
					string loc = Localizer.Str("InDesign tried to place {0} but doesn't know how to"
						+ " place a file of this type.").LocFormat(fileName);
					throw new InvalidPADataException(bareMsg, loc);
				}
				// This code is translated only for names ending in ".indd", in any case, so
				// "Cover.INDD" matches. Other files with this code are logged and rethrown.
				if (e.ErrorCode == 29442 
					&& fileName.EndsWith(".indd", StringComparison.InvariantCultureIgnoreCase)) // nested indesign file
				{
					string bareMsg = $"InDesign tried to place {fileName} but it might be corrupted or"  
						+ " it might be from a later version of InDesign.";
					string loc = Localizer.Str("InDesign tried to place {0} but it might be corrupted or"
						+ " it might be from a later version of InDesign.").LocFormat(fileName);
					throw new InvalidPADataException(bareMsg, loc);
				}
				if (e.ErrorCode == 2) //cancelled by user
				{
					throw new QuietPACancel("The user cancelled the operation.");
				}
				//unknown issue
				ErrorUtils.LogParameters(fileName);
				// A bare throw keeps the original COM exception and its stack trace.
				throw; //rethrow the underlying exception
			}
		}
	}
}
