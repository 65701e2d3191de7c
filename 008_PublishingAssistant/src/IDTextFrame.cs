/*
 * Wraps either an InDesign TextFrame or an EndnoteTextFrame COM proxy in one type, so callers can
 * read, set and call the members both share without checking which kind they hold. The backing
 * object is stored once at construction in textFrame. Every accessor casts it with GetAsTextFrame
 * first and falls back to GetAsEndNoteTextFrame when that cast gives null. Members in the
 * Extensions region forward to TextFrame extension methods only and throw NotImplementedException
 * for endnote frames. Frame links are set with unwrapped proxies, and the static IDTextFrames
 * helper turns a 1-based Objects collection into a list of wrappers.
 */
using InDesign;
using PublishingAssistant.Extensions;
using System;
using System.Collections.Generic;
using System.Diagnostics;

namespace PublishingAssistant
{
	/// <summary>
	///     Helps classes deal with the limitations of COM automation. Since we can't modify COM proxy types,
	///     this class helps us provide safe versions of them.
	/// </summary>
	public class IDTextFrame
	{
		/// <summary>
		/// Holds the raw COM proxy, either a TextFrame or an EndnoteTextFrame; it stays null only
		/// when the object constructor is called with safe set to true and gets null or an
		/// unsupported type.
		/// </summary>
		private readonly object textFrame;
		/// <summary>
		/// Each read-only wrapper below tries the TextFrame cast first and, when it gives null,
		/// reads the same member from the endnote frame; the cast runs twice per read, once for the
		/// test and once for the value.
		/// </summary>
		public int Id => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Id : GetAsTextFrame().Id;

		public int Index => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Index : GetAsTextFrame().Index;

		public AnchoredObjectSetting AnchoredObjectSettings => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().AnchoredObjectSettings : GetAsTextFrame().AnchoredObjectSettings;

		public int TextFrameIndex => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().TextFrameIndex : GetAsTextFrame().TextFrameIndex;

		public Lines Lines => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Lines : GetAsTextFrame().Lines;

		public Tables Tables => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Tables : GetAsTextFrame().Tables;

		public Paragraphs Paragraphs => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Paragraphs : GetAsTextFrame().Paragraphs;

		public TextColumns TextColumns => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().TextColumns : GetAsTextFrame().TextColumns;

		public TextStyleRanges TextStyleRanges => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().TextStyleRanges : GetAsTextFrame().TextStyleRanges;

		public TextWrapPreference TextWrapPreferences => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().TextWrapPreferences : GetAsTextFrame().TextWrapPreferences;

		public Characters Characters => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Characters : GetAsTextFrame().Characters;

		public Words Words => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Words : GetAsTextFrame().Words;

		public InsertionPoints InsertionPoints => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().InsertionPoints : GetAsTextFrame().InsertionPoints;

		public Texts Texts => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Texts : GetAsTextFrame().Texts;

		public Page ParentPage => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().ParentPage : GetAsTextFrame().ParentPage;

		public object Parent => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Parent : GetAsTextFrame().Parent;

		public bool Overflows => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Overflows : GetAsTextFrame().Overflows;

		public TextFramePreference TextFramePreferences => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().TextFramePreferences : GetAsTextFrame().TextFramePreferences;

		public Story ParentStory => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().ParentStory : GetAsTextFrame().ParentStory;

		/// <summary>
		/// Calls FindText with no arguments on whichever frame is backing and returns its result as
		/// an object.
		/// </summary>
		public object FindText => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().FindText() : GetAsTextFrame().FindText();

		/// <summary>
		/// False only after the object constructor ran with safe set to true and no frame was
		/// stored; the other members assume a frame is present, so check this first on such
		/// instances.
		/// </summary>
		public bool IsValid => textFrame != null;

		public string Name
		{
			get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Name : GetAsTextFrame().Name;
			// Setters cast once into a local and pick the branch from that, so the write goes to
			// exactly one of the two proxy types.
			set
			{
				TextFrame asTextFrame = GetAsTextFrame();
				if (asTextFrame != null)
				{
					asTextFrame.Name = value;
				}
				else
				{
					GetAsEndNoteTextFrame().Name = value;
				}
			}
		}

		public double AbsoluteRotationAngle
		{
			get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().AbsoluteRotationAngle : GetAsTextFrame().AbsoluteRotationAngle;
			set
			{
				TextFrame asTextFrame = GetAsTextFrame();
				if (asTextFrame != null)
				{
					asTextFrame.AbsoluteRotationAngle = value;
				}
				else
				{
					GetAsEndNoteTextFrame().AbsoluteRotationAngle = value;
				}
			}
		}

		public ObjectStyle AppliedObjectStyle
		{
			get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().AppliedObjectStyle : GetAsTextFrame().AppliedObjectStyle;
			set
			{
				TextFrame asTextFrame = GetAsTextFrame();
				if (asTextFrame != null)
				{
					asTextFrame.AppliedObjectStyle = value;
				}
				else
				{
					GetAsEndNoteTextFrame().AppliedObjectStyle = value;
				}
			}
		}

		public object Contents
		{
			get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Contents : GetAsTextFrame().Contents;
			set
			{
				TextFrame asTextFrame = GetAsTextFrame();
				if (asTextFrame != null)
				{
					asTextFrame.Contents = value;
				}
				else
				{
					GetAsEndNoteTextFrame().Contents = value;
				}
			}
		}

		public double FillTint
		{
			get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().FillTint : GetAsTextFrame().FillTint;
			set
			{
				TextFrame asTextFrame = GetAsTextFrame();
				if (asTextFrame != null)
				{
					asTextFrame.FillTint = value;
				}
				else
				{
					GetAsEndNoteTextFrame().FillTint = value;
				}
			}
		}

		public string Label
		{
			get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Label : GetAsTextFrame().Label;
			set
			{
				TextFrame asTextFrame = GetAsTextFrame();
				if (asTextFrame != null)
				{
					asTextFrame.Label = value;
				}
				else
				{
					GetAsEndNoteTextFrame().Label = value;
				}
			}
		}

		public object NextTextFrame
		{
			get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().NextTextFrame : GetAsTextFrame().NextTextFrame;
			set
			{
				// An IDTextFrame passed in is unwrapped to its backing proxy because the COM
				// property expects a native frame object; any other value, such as a raw
				// TextFrame, is passed through unchanged.
				IDTextFrame idFrame = value as IDTextFrame;
				object obj = idFrame != null ? idFrame.GetBackingTextFrame() : value;

				TextFrame asTextFrame = GetAsTextFrame();
				if (asTextFrame != null)
				{
					asTextFrame.NextTextFrame = obj;
				}
				else
				{
					GetAsEndNoteTextFrame().NextTextFrame = obj;
				}
			}
		}

		public object PreviousTextFrame
		{
			get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().PreviousTextFrame : GetAsTextFrame().PreviousTextFrame;
			set
			{
				// Unwraps the value the same way as the NextTextFrame setter before linking.
				IDTextFrame idFrame = value as IDTextFrame;
				object obj = idFrame != null ? idFrame.GetBackingTextFrame() : value;

				TextFrame asTextFrame = GetAsTextFrame();
				if (asTextFrame != null)
				{
					asTextFrame.PreviousTextFrame = obj;
				}
				else
				{
					GetAsEndNoteTextFrame().PreviousTextFrame = obj;
				}
			}
		}

		public object FillColor
		{
			get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().FillColor : GetAsTextFrame().FillColor;
			set
			{
				TextFrame asTextFrame = GetAsTextFrame();
				if (asTextFrame != null)
				{
					asTextFrame.FillColor = value;
				}
				else
				{
					GetAsEndNoteTextFrame().FillColor = value;
				}
			}
		}

		public object GeometricBounds
		{
			get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().GeometricBounds : GetAsTextFrame().GeometricBounds;
			set
			{
				TextFrame asTextFrame = GetAsTextFrame();
				if (asTextFrame != null)
				{
					asTextFrame.GeometricBounds = value;
				}
				else
				{
					GetAsEndNoteTextFrame().GeometricBounds = value;
				}
			}
		}

		/// <summary>
		/// Returns null instead of throwing when reading the bounds fails with the overflow error
		/// code; any other COM error is rethrown with its original stack.
		/// </summary>
		public object SafeGeometricBounds
		{
			get
			{
				try
				{
					return GeometricBounds;
				}
				catch (System.Runtime.InteropServices.COMException ex)
				{
					if (ex.ErrorCode == 30614) // Error code for overflowing text frame.
					{
						return null;
					}
					throw;
				}
			}
		}

		/// <summary>
		/// Detects overflow by reading GeometricBounds only for its side effect: a clean read
		/// returns false, the overflow error code returns true, and other COM errors propagate. The
		/// attribute keeps a debugger in Just My Code mode from stopping here while that exception
		/// is thrown and caught.
		/// </summary>
		[DebuggerNonUserCode()]
		public bool InOverflow()
		{
			try
			{
				TextFrame asTextFrame = GetAsTextFrame();
				if (asTextFrame != null)
				{
					_ = asTextFrame.GeometricBounds;
				}
				else
				{
					_ = GetAsEndNoteTextFrame().GeometricBounds;
				}
				return false;
			}
			catch (System.Runtime.InteropServices.COMException ex)
			{
				if (ex.ErrorCode == 30614) // Error code for overflowing text frame.
				{
					return true;
				}
				throw;
			}
		}

		public bool Visible
		{
			get => GetAsTextFrame() == null ? GetAsEndNoteTextFrame().Visible : GetAsTextFrame().Visible;
			set
			{
				TextFrame asTextFrame = GetAsTextFrame();
				if (asTextFrame != null)
				{
					asTextFrame.Visible = value;
				}
				else
				{
					GetAsEndNoteTextFrame().Visible = value;
				}
			}
		}

		/// <summary>
		/// The typed constructors reject null with ArgumentException, so an instance built through
		/// them always has a backing frame.
		/// </summary>
		public IDTextFrame(TextFrame tf)
		{
			if (tf == null)
			{
				throw new ArgumentException("IDTextFrame cannot be initialized with a null value.");
			}
			textFrame = tf;
		}

		public IDTextFrame(EndnoteTextFrame tf)
		{
			if (tf == null)
			{
				throw new ArgumentException("IDTextFrame cannot be initialized with a null value.");
			}
			textFrame = tf;
		}

		/// <summary>
		/// Accepts a frame of either kind or another IDTextFrame; with safe set to true, null or an
		/// unsupported type leaves the instance empty instead of throwing.
		/// </summary>
		public IDTextFrame(object o, bool safe = false)
		{
			if (o == null)
			{
				if (!safe)
				{
					throw new ArgumentException("IDTextFrame cannot be initialized with a null value.");
				}

				return;
			}

			if (o is EndnoteTextFrame || o is TextFrame)
			{
				textFrame = o;
			}
			else if (o is IDTextFrame frame)
			{
				// Copies the other wrapper's backing proxy rather than nesting wrappers, so the
				// casts in the accessors still find a native frame.
				textFrame = frame.GetBackingTextFrame();
			}
			else if (!safe)
			{
				// Logs the rejected object before throwing; the exception message names its type
				// through DebugUtilities.
				PADebug.LogObject(o);
				throw new ArgumentException("IDTextFrame can only be initialized with a TextFrame or an EndnoteTextFrame. You passed in a " +
				                            Utilities.DebugUtilities.GetTypeName(o));
			}
		}

		/// <summary>
		/// Returns the stored proxy as is, or null for an empty instance; used to unwrap a wrapper
		/// before handing a frame to COM.
		/// </summary>
		public object GetBackingTextFrame()
		{
			return textFrame;
		}

		/// <summary>
		/// Both casts use as, so the one that does not match the backing type returns null rather
		/// than throwing.
		/// </summary>
		public TextFrame GetAsTextFrame()
		{
			return textFrame as TextFrame;
		}

		public EndnoteTextFrame GetAsEndNoteTextFrame()
		{
			return textFrame as EndnoteTextFrame;
		}

		#region Extensions

		/// <summary>
		/// The members in this region forward to extension methods defined for TextFrame and throw
		/// NotImplementedException for endnote frames, so callers that may hold endnote frames must
		/// check GetAsTextFrame first.
		/// </summary>
		public string IDContents()
		{
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				return asTextFrame.IDContents();
			}

			throw new NotImplementedException("IDContents is not supported for EndnoteTextFrames.");
		}

		public double[] IDGeometricBounds()
		{
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				return asTextFrame.IDGeometricBounds();
			}

			throw new NotImplementedException("IDGeometricBounds is not supported for EndnoteTextFrames.");
		}

		/// <summary>
		/// Indexes the array from IDGeometricBounds; a direction outside the array's range throws
		/// IndexOutOfRangeException, and an endnote frame throws before any indexing.
		/// </summary>
		public double IDGeometricBounds(int direction)
		{
			return IDGeometricBounds()[direction];
		}

		public double IDStrokeWeight()
		{
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				return asTextFrame.IDStrokeWeight();
			}

			throw new NotImplementedException("IDStrokeWeight is not supported for EndnoteTextFrames.");
		}

		public string IDFillColorName()
		{
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				return asTextFrame.IDFillColorName();
			}

			throw new NotImplementedException("IDFillColorName is not supported for EndnoteTextFrames.");
		}

		public IDTextFrame IDOverride(Page pg)
		{
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				// Wraps the result of the extension call in a new IDTextFrame, which throws
				// ArgumentException if that result is null.
				return new IDTextFrame(asTextFrame.IDOverride(pg));
			}

			throw new NotImplementedException("IDOverride is not supported for EndnoteTextFrames.");
		}

		public IDTextFrame IDNextTextFrame(bool safe = false)
		{
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				// The safe flag is passed on unchanged to the extension, which already returns an
				// IDTextFrame.
				return asTextFrame.IDNextTextFrame(safe);
			}

			throw new NotImplementedException("IDNextTextFrame is not supported for EndnoteTextFrames.");
		}

		public IDTextFrame IDPreviousTextFrame(bool safe = false)
		{
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				return asTextFrame.IDPreviousTextFrame(safe);
			}

			throw new System.NotImplementedException("IDPreviousTextFrame is not supported for EndnoteTextFrames.");
		}

		#endregion

		#region Method Wrappers

		/// <summary>
		///     Uses the method from TextFrame, or, if that's null, EndnoteTextFrame.
		/// </summary>
		[DebuggerNonUserCode()]
		public object Place(string fileName)
		{
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				// Passes false as the second argument of Place on either frame type and returns
				// what Place returns.
				return asTextFrame.Place(fileName, false);
			}

			return GetAsEndNoteTextFrame().Place(fileName, false);
		}

		/// <summary>
		///     Uses the method from TextFrame, or, if that's null, EndnoteTextFrame.
		/// </summary>
		public void Select()
		{
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				// idReplaceWith makes this frame the whole selection instead of adding it to the
				// existing one.
				asTextFrame.Select(idSelectionOptions.idReplaceWith);
			}
			else
			{
				GetAsEndNoteTextFrame().Select(idSelectionOptions.idReplaceWith);
			}
		}

		/// <summary>
		///     Uses the method from TextFrame, or, if that's null, EndnoteTextFrame.
		/// </summary>
		public void Delete()
		{
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				asTextFrame.Delete();
			}
			else
			{
				GetAsEndNoteTextFrame().Delete();
			}
		}

		/// <summary>
		///     Uses the method from TextFrame, or, if that's null, EndnoteTextFrame.
		/// </summary>
		public void Fit(idFitOptions fitOptions)
		{
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				asTextFrame.Fit(fitOptions);
			}
			else
			{
				GetAsEndNoteTextFrame().Fit(fitOptions);
			}
		}

		/// <summary>
		///     Uses the method from TextFrame, or, if that's null, EndnoteTextFrame.
		/// </summary>
		public void SendToBack()
		{
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				asTextFrame.SendToBack();
			}
			else
			{
				GetAsEndNoteTextFrame().SendToBack();
			}
		}

		/// <summary>
		///     Uses the method from TextFrame, or, if that's null, EndnoteTextFrame.
		/// </summary>
		public void BringToFront()
		{
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				asTextFrame.BringToFront();
			}
			else
			{
				GetAsEndNoteTextFrame().BringToFront();
			}
		}

		/// <summary>
		///     Uses the method from TextFrame, or, if that's null, EndnoteTextFrame.
		/// </summary>
		public void Recompose()
		{
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				asTextFrame.Recompose();
			}
			else
			{
				GetAsEndNoteTextFrame().Recompose();
			}
		}

		/// <summary>
		///     Uses the method from TextFrame, or, if that's null, EndnoteTextFrame.
		/// </summary>
		public void ApplyObjectStyle(ObjectStyle objectStyle, bool clearOverrides, bool clearOverridesThruRootStyle)
		{
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				asTextFrame.ApplyObjectStyle(objectStyle, clearOverrides, clearOverridesThruRootStyle);
			}
			else
			{
				GetAsEndNoteTextFrame().ApplyObjectStyle(objectStyle, clearOverrides, clearOverridesThruRootStyle);
			}
		}

		/// <summary>
		///     Uses the method from TextFrame, or, if that's null, EndnoteTextFrame.
		/// </summary>
		public void Move(Page page)
		{
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				asTextFrame.Move(page);
			}
			else
			{
				GetAsEndNoteTextFrame().Move(page);
			}
		}

		/// <summary>
		///     Uses the method from TextFrame, or, if that's null, EndnoteTextFrame.
		/// </summary>
		public void Move(double[] location)
		{
			// Overload taking a location array instead of a page; the array is passed through to
			// Move without checks.
			TextFrame asTextFrame = GetAsTextFrame();
			if (asTextFrame != null)
			{
				asTextFrame.Move(location);
			}
			else
			{
				GetAsEndNoteTextFrame().Move(location);
			}
		}

		#endregion

		#region Helper Methods

		/// <summary>
		///     Puts the given Objects collection into a generic list of IDTextFrames.
		///     This is the smart, easy way to untangle the Objects type.
		/// </summary>
		public static List<IDTextFrame> IDTextFrames(Objects o)
		{
			List<IDTextFrame> list = new List<IDTextFrame>();
			// Objects is a 1-based COM collection, so the loop runs from 1 to Count inclusive, and
			// an empty collection gives an empty list. Each item goes through the object
			// constructor without safe, so any item that is not a text frame throws
			// ArgumentException.
			for (int i = 1; i <= o.Count; i++)
			{
				list.Add(new IDTextFrame(o[i]));
			}

			return list;
		}

		public override string ToString()
		{
			if (GetAsTextFrame() != null)
			{
				// Joins the label and the contents truncated with a limit of 50 using a single
				// space; for a plain frame the contents come from the IDContents extension.
				return GetAsTextFrame().Label + " " + Utilities.StringUtilities.TruncateString(GetAsTextFrame().IDContents(), 50);
			}

			// Endnote frames take the same format here, calling IDContents on the endnote frame
			// directly rather than through this class's IDContents, which would throw.
			return GetAsEndNoteTextFrame().Label + " " + Utilities.StringUtilities.TruncateString(GetAsEndNoteTextFrame().IDContents(), 50);
		}

		#endregion
	}
}
