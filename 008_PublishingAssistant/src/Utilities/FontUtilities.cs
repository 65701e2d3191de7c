using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;
using InDesign;
using PublishingAssistant.PAForms;
using Paratext.Data;
using NetLoc;
using Application = System.Windows.Forms.Application;

namespace PublishingAssistant.Utilities
{
	public static class FontUtilities
	{
		public static bool ForceUpdateWasCancelled;
		/// <summary>
		/// Returns the catalog only when GetFontCatalog reported errors; otherwise the result is
		/// null. Null is also returned if InDesign could not be started.
		/// </summary>
		public static Dictionary<string, FontFamilyItem> ForceFontCatalogUpdate(IDApplicationVersion idVersion)
		{
			ForceUpdateWasCancelled = false;
			Dictionary<string, FontFamilyItem> ret = null;
			using (var wait = new ProgressForm())
			{
				// don't allow user to cancel this since we have not finished accomplishing anything'
				wait.Show();
				wait.cmdCancel.Enabled = false;
				// The bar is filled to 100 with an animated glow, so it acts as a busy indicator,
				// not real progress.
				wait.pbar.Value = 1;
				wait.pbar.Visible = true;
				wait.pbar.MinValue = 0;
				wait.pbar.MaxValue = 100;
				wait.pbar.Value = 100;
				wait.pbar.GlowPosition = 1;
				wait.pbar.Animate = true;
				wait.Timer1.Enabled = false;

				// Make the wait screen update right away
				Application.DoEvents();

				wait.ProgressSetMax(2, String.Format(Localizer.Str("Starting InDesign {0}"), idVersion));
				if (IDUtilities.CreateIdAppObject(idVersion))
				{
					bool anyErrors = false;

					Trace.TraceInformation("!!! Module1 1553 G_IdApp is {0}null", PAGlobal.IDApp == null ? "" : "not ");
					ret = FontCatalog.GetFontCatalog(PAGlobal.IDApp, out anyErrors, (i, s) => wait.ProgressSetMax(i, s), i =>
						{
							wait.ProgressSetValue(i);
							// Keeps the cancel flag for callers; returning false tells the catalog
							// reader to stop.
							ForceUpdateWasCancelled = PAGlobal.SafeCheckCancel();
							return !ForceUpdateWasCancelled;
						});

					if (!anyErrors)
					{
						ret = null;
					}

				}

				wait.Close();
				return ret;
			}
		}

		/// <summary>
		/// The quick rebuild of the catalog (the thorough one first deletes the catalog file): the
		/// host's fonts are collected into the catalog as ForceFontCatalogUpdate does.
		/// </summary>
		public static Dictionary<string, FontFamilyItem> QuickForceFontCatalogUpdate(IDApplicationVersion idVersion) =>
			ForceFontCatalogUpdate(idVersion);

		/// <summary>
		/// The host's font of the family in the style (with no style, the family's first font);
		/// null when the host does not know it.
		/// </summary>
		public static InDesign.Font AdobeFont(InDesign.Application idApp, string fontName, string fontStyle = null)
		{
			foreach (InDesign.Font font in idApp.Fonts.IDToList<InDesign.Font>())
			{
				if (font.FontFamily == fontName && (fontStyle == null || font.FontStyleName == fontStyle))
					return font;
			}
			return null;
		}
	}
}
