/*
 * Builds a plain-text report of how much column space the primary and secondary texts of a diglot
 * take, from the measured totals in a WhiteSpaceData. Init turns each text's totals into shares of
 * its typeset length with Proportions and stores them in the eight fields. It then joins the
 * Compare lines, the Suggestions and two Statistics blocks with Separator. The form has a single
 * Close button: OK is relabeled and also made the cancel button, so Escape closes the form too.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using PublishingAssistant.Documents;
using PublishingAssistant.Utilities;
using static NetLoc.Localizer;

namespace PublishingAssistant.PAForms
{
	/// <summary>
	/// How well the two texts of a diglot fill their columns (from the white space the documents'
	/// pages measured, in centimeters), with comparisons and suggestions for balancing them (the
	/// VB program's FrmDiglotWhiteSpaceReport reports the same).
	/// </summary>
	public class DiglotWhitespaceReportForm : SimpleDialogForm
	{
		private const string Separator = "\r\n------------------------------------------------------\r\n";
		private readonly TextBox uiStatsTextBox = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Vertical, Height = 420 };

		/// <summary>
		/// Shares of each text's typeset length, set in Init: body text, note text, space added in
		/// the body, and space left at the column bottom. The four shares of one text add up to 1.
		/// </summary>
		private double bodyPrimary, notePrimary, extraBodyPrimary, extraNotePrimary;
		private double bodySecondary, noteSecondary, extraBodySecondary, extraNoteSecondary;

		public DiglotWhitespaceReportForm() : base("Diglot White Space Report", new Size(640, 500))
		{
			AddRow(null, uiStatsTextBox);
			OkButton.Text = "Close";
			// The base close button is removed so the relabeled OK is the only button; making it
			// CancelButton lets Escape close the form.
			Buttons.Controls.Remove(CloseButton);
			CancelButton = OkButton;
		}

		/// <summary>Writes the report of the measured documents (totalPages pages).</summary>
		public void Init(WhiteSpaceData data, int totalPages, PADocument doc)
		{
			var primary = Proportions(data.PrimaryData, out bodyPrimary, out notePrimary, out extraBodyPrimary, out extraNotePrimary);
			var secondary = Proportions(data.SecondaryData, out bodySecondary, out noteSecondary, out extraBodySecondary, out extraNoteSecondary);
			// The white-space figure is the mean of the two texts' white-space shares: 10% and 20%
			// give 15.0%.
			uiStatsTextBox.Text = Str("An analysis has been performed of your InDesign job to see how well balanced the two diglot texts are. You can use this analysis to help detemine which PubAssist parameters may need to be changed to more efficiently utilize space in this publication.") +
				Separator + Str("Total analyzed InDesign pages = ") + totalPages + "\r\n" +
				((extraBodyPrimary + extraNotePrimary + extraBodySecondary + extraNoteSecondary) / 2).ToString("P1") + Str(" of the usable space on these pages is white space.") +
				Separator + Str("Comparision Statistics:") + "\r\n" +
				Compare(bodyPrimary - bodySecondary, "* Body - the primary body uses about {0} more of the column than the secondary.",
					"* Body - the secondary body uses about {0} more of the column than the primary.") + "\r\n" +
				Compare(notePrimary - noteSecondary, "* Note text - the primary notes use about {0} more of the column than the secondary.",
					"* Note text - the secondary notes use about {0} more of the column than the primary.") + "\r\n" +
				Compare(bodyPrimary + notePrimary - bodySecondary - noteSecondary, "* Total text - the primary body + notes uses about {0} more of the column than the secondary.",
					"* Total text - the secondary body + notes uses about {0} more of the column than the primary.") + "\r\n" +
				Compare(extraBodyPrimary + extraNotePrimary - extraBodySecondary - extraNoteSecondary,
					"* Extra space - the primary text's white space leaves about {0} more of the column than the secondary text.",
					"* Extra space - the secondary text's white space leaves about {0} more of the column than the primary text.") +
				Separator + Suggestions(bodyPrimary, bodySecondary, notePrimary, noteSecondary,
					doc.Preferences.DiglotSecondaryProjectColWidth, doc.Preferences.DefaultColWidth) +
				Separator + Statistics(Str("Primary Text Statistics:"), Str(" of total primary"), data.PrimaryData, primary,
					bodyPrimary, notePrimary, extraBodyPrimary, extraNotePrimary) +
				Separator + Statistics(Str("Secondary Text Statistics:"), Str(" of total secondary"), data.SecondaryData, secondary,
					bodySecondary, noteSecondary, extraBodySecondary, extraNoteSecondary);
		}

		/// <summary>Each part as a share of the text's whole typeset length, which is returned (the body without its added space).</summary>
		private static double Proportions(FrameWhiteSpaceData text, out double body, out double note, out double extraBody, out double extraNote)
		{
			// galley is the text's whole typeset length: body (which includes its added space),
			// plus footnotes, plus the space left under the notes. For example, TotalBody 100,
			// ExtraBodySpace 10, TotalFootnote 20 and ExtraFootnoteSpace 30 give galley 150, body
			// 0.6, note 0.133, extraBody 0.067 and extraNote 0.2. A zero galley gives NaN or
			// infinite shares, since double division does not throw.
			var galley = text.TotalBody + text.TotalFootnote + text.ExtraFootnoteSpace;
			body = (text.TotalBody - text.ExtraBodySpace) / galley;
			note = text.TotalFootnote / galley;
			extraBody = text.ExtraBodySpace / galley;
			extraNote = text.ExtraFootnoteSpace / galley;
			return galley;
		}

		/// <summary>
		/// A positive delta picks the primary-more wording; otherwise the secondary-more wording is
		/// used with the delta negated, so the printed percentage is never negative. A zero delta
		/// reads as the secondary being more by 0.0%.
		/// </summary>
		private static string Compare(double delta, string primaryMore, string secondaryMore) =>
			delta > 0 ? string.Format(Str(primaryMore), delta.ToString("P1")) : string.Format(Str(secondaryMore), (-delta).ToString("P1"));

		private static string Statistics(string heading, string ofTotal, FrameWhiteSpaceData text, double galley,
			double body, double note, double extraBody, double extraNote) =>
			heading + "\r\n" +
			Str("* Total typeset length is ") + galley.ToString("#,###,###.#") + Str(" centimeters") +
			Str(" of which body + notes = ") + (text.TotalBody - text.ExtraBodySpace + text.TotalFootnote).ToString("#,###,###.#") + Str(" centimeters") +
			Str(" and white space = ") + (text.ExtraBodySpace + text.ExtraFootnoteSpace).ToString("#,###,###.#") + Str(" centimeters") + "\r\n" +
			Str("* Body text = ") + body.ToString("P1") + ofTotal + "\r\n" +
			Str("* Note text = ") + note.ToString("P1") + ofTotal + "\r\n" +
			Str("* White space added into the body to align chapters = ") + extraBody.ToString("P1") + ofTotal + "\r\n" +
			Str("* White space left at the bottom of the column = ") + extraNote.ToString("P1") + ofTotal + "\r\n" +
			Str("* Total text = ") + (body + note).ToString("P1") + ofTotal + "\r\n" +
			Str("* Total white space = ") + (extraBody + extraNote).ToString("P1") + ofTotal;

		/// <summary>
		/// What to change so the texts take the same room: the secondary column's width (as a share
		/// of the columns, weighted by each text's length) or a text's font size.
		/// </summary>
		protected static string Suggestions(double bodyPrimary, double bodySecondary, double notePrimary, double noteSecondary,
			string secondaryColumnWidth, double defaultColumnWidth)
		{
			var s = Str("Suggestions - to help you better balance the two texts:") + "\r\n";
			// When the combined text shares are treated as equal within 0.01, only the
			// congratulation is returned.
			if (MathUtilities.DoubleEquals(Math.Abs(bodyPrimary + notePrimary - bodySecondary - noteSecondary), 0, 0.01))
				return s + Str("*  Congratulations! The difference in white space between the two texts is less than 1%.");
			// A gap in note shares over 0.05 adds a warning. The ratio wording is used only when
			// the smaller share is above 0.00001, which avoids dividing by a zero share; notes of
			// 0.15 against 0.10 read as 50.0% more.
			if (Math.Abs(notePrimary - noteSecondary) > 0.05)
			{
				if (notePrimary > noteSecondary)
					s += noteSecondary > 0.00001
						? string.Format(Str("* The primary text has {0} more notes than the secondary text. "), (notePrimary / noteSecondary - 1).ToString("P1"))
						: Str("* The primary text has notes but the secondary text does not. ");
				else
					s += notePrimary > 0.00001
						? string.Format(Str("* The secondary text has {0} more notes than the primary text. "), (noteSecondary / notePrimary - 1).ToString("P1"))
						: Str("* The secondary text has notes but the primary text does not. ");
				s += Str("This problem cannot be resolved by adjusting column widths or font sizes. Is it possible to typeset the job without notes?") + "\r\n";
			}
			// The secondary column's share: half when not set, a percentage, or a width against the default column's.
			var proportion = secondaryColumnWidth == "" || secondaryColumnWidth == "0" ? 0.5
				: secondaryColumnWidth.Contains("%") ? ParseUtilities.ParseDoublePercent(secondaryColumnWidth) / 100.0
				: UnitUtilities.ConvertStringValueToUnits(secondaryColumnWidth, MeasuringUnits.MuCentimeters, MeasuringUnits.MuCentimeters) / defaultColumnWidth;
			var primaryText = bodyPrimary + notePrimary;
			var secondaryText = bodySecondary + noteSecondary;
			// proposed is the secondary share that would make each column's width proportional to
			// its text's length. With proportion 0.5, primaryText 0.8 and secondaryText 0.9,
			// proposed = 0.45 / (0.4 + 0.45) ≈ 0.529, so the secondary column widens by about
			// 5.9%.
			var proposed = secondaryText * proportion / (primaryText * (1.0 - proportion) + secondaryText * proportion);
			var or = "\r\n" + Str("    or") + "\r\n";
			// For a proportion between 0 and 1, proposed exceeds proportion exactly when the
			// secondary text is longer. Font changes use the ratio of the two lengths: with 0.8
			// and 0.9 the secondary font shrinks by 11.1%.
			if (proposed > proportion)
				return s + string.Format(Str("* You may want to try increasing the secondary text's column width by {0}. In other words, try setting the secondary project column width to {1}."),
						(proposed / proportion - 1.0).ToString("P1"), proposed.ToString("P1")) + or +
					string.Format(Str("* You may want to try decreasing the secondary text's fontsize by {0}."), (1.0 - primaryText / secondaryText).ToString("P1")) + or +
					string.Format(Str("* You may want to try increasing the primary text's fontsize by {0}. NOTE: Even though this could reduce the amount of whitespace on the pages, it would not reduce the number of pages."),
						(secondaryText / primaryText - 1.0).ToString("P1"));
			// The primary text is as long or longer, so the secondary column narrows, the primary
			// font shrinks, or the secondary font grows by the length ratio.
			return s + string.Format(Str("* You may want to try decreasing the secondary text's column width by {0}. In other words, try setting the secondary project column width to {1}."),
					(1.0 - proposed / proportion).ToString("P1"), proposed.ToString("P1")) + or +
				string.Format(Str("* You may want to try decreasing the primary text's fontsize by {0}."), (1.0 - secondaryText / primaryText).ToString("P1")) + or +
				string.Format(Str("* You may want to try increasing the secondary text's fontsize by {0}. NOTE: Even though this could reduce the amount of whitespace on the pages, it would not reduce the number of pages."),
					(primaryText / secondaryText - 1.0).ToString("P1"));
		}

		protected override void OnShown(EventArgs e)
		{
			// Setting SelectionLength to 0 keeps the report's text from showing as selected when
			// the form appears.
			uiStatsTextBox.SelectionLength = 0;
			base.OnShown(e);
		}
	}
}
