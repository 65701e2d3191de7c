namespace PublishingAssistant
{
    using System;
    using System.Diagnostics;
    using System.IO;
    using System.Runtime.InteropServices;
    using InDesign;
    using Microsoft.Win32;

    /// <summary>
    /// Wrapper class to work with Document Metadata stored in Bag containers.
    /// </summary>
    public class DocumentMetadata
    {
#if false // repeat: the older copy of PublishingAssistant.MtData (011 MtData.cs, same values, later names and more members)
	    /// <summary>
	    /// Enumerate metadata Items
	    /// </summary>
	    public enum MtData
		{
			/// <summary>
			/// Starts at 1 so that names index i maps to value i + 1; new members must be appended
			/// at the end.
			/// </summary>
			mtNumberOfColumns = 1,
			mtVerticalJustify,
			mtTopMargin,
			mtBottomMargin,
			mtInsideMargin,
			mtOutsideMargin,
			mtPageWidth,
			mtPageHeight,
			mtDefaultFontName,
			mtDefaultFontSize,
			mtColumnGutter,
			mtColumnGutterRule,
			mtNoteLineSize,
			mtBodyLineSize,
			mtHeaderIncludeVerseNumber,
			mtHeaderPageNumberLocation,
			mtHeaderReferenceLocation,
			mtHeaderChapVerseSeparator,
			mtImportIllustrations,
			mtCJKLayout,
			mtBookName,
			mtVJustParBetween,
			mtFootnotesOnSeparateLines,
			mtNoteRule,
			mtSpacingLetterBasic,
			mtSpacingLetterSquash,
			mtSpacingLetterStretch,
			mtSpacingWordBasic,
			mtSpacingWordSquash,
			mtSpacingWordStretch,
			mtStudyBibleLayout,
			mtHeaderConsecutiveSeparator,
			mtHeaderNonConsecutiveSeparator,
			mtOMA,
			mtRTL,
			mtRequiresIDME,
			mtParaJust,
			mtTypesetFNotes,
			mtTypesetXRefs,
			mtDefaultHeader,
			mtNoteFrameStyle,
			mtNoteGutterRule,
			mtDiglot,
			mtDiglotSecondaryProject,
			mtDiglotSecondaryProjectColWidth,
			mtConcordance,
			mtConcContinuationChar,
			mtConcContinuationCharLocation,
			mtConcContinueKeyword,
			mtDiglotFnFrameAtBottom,
			mtChapterNumber,
			mtPsalmsChapterNumber,
			mtDiglotAlignmentOptions,
			mtSpaceBetweenFtAndXt,
			mtShowPageNumberFirstPage,
			mtDiglotRunningHeaderSource,
			mtHeaderSpaceBelow,
			mtPageBinding,
			mtDiglotPgNumSource,
			mtDiglotColumnLayout,
			mtCJKNoteStyle,
			mtIDVersion,
			mtSpacingGlyphScaleBasic,
			mtSpacingGlyphScaleSquash,
			mtSpacingGlyphScaleStretch,
			mtColumnGutterRuleTopOffset,
			mtColumnGutterRuleBottomOffset,
			mtHeaderInsideLP,
			mtHeaderCenterLP,
			mtHeaderOutsideLP,
			mtHeaderInsideRP,
			mtHeaderCenterRP,
			mtHeaderOutsideRP,
			mtFooterInside,
			mtFooterCenter,
			mtFooterOutside,
			mtHeaderUserDefinedStyle,
			mtHeaderReferenceHandling,
			mtHeaderNonConsecutiveSeparatorVerseOnly,
			mtFnoteRenumberingOptions,
			mtXrefRenumberingOptions,
			mtNoteFrameGutterWidth,
			mtDiglotRespectVersification,
			mtPageNumberScriptName,
			mtChapterNumberScriptName,
			mtVerseNumberScriptName,
			mtDefaultComposer,
			mtPADataVersion,
			mtBookNameInfos,
			mtSingleChapterBookHideChapterNum,
			mtEFnoteRenumberingOptions,
			mtShowFigReference,
			mtMergeFnotesAndXrefs,
			mtNoteFrameBottomInsetSpacing,
			mtMarginalVerses,
			mtMarginalVersesLocation,
			mtMarginalVersesTextMarker,
			mtMarginalVersesOffset,
			mtMarginalVersesToShow,
			mtMarginalVersesHideInBody,
			mtMarginalVersesPoetryMarkers,
			mtImageToCaptionSpace,
			mtPODCover,
			mtPODPages,
			mtHideFnoteCallee,
			mtHideXrefCallee,
			mtFontSizeNotes,
			mtProjectName,
			mtProjectGuid,
			mtDiglotSecondaryProjectGuid,
		};
#endif

		private const string METADATA_NAMESPACE = "http://ns.adobe.com/xap/1.0/";
		private readonly Document idDoc;
		private readonly bool current;

		private DocumentMetadata(Document idDoc, bool current)
		{
			this.idDoc = idDoc;
			this.current = current;
		}

		public static DocumentMetadata Metadata(Document idDoc)
		{
			return new DocumentMetadata(idDoc, true);
		}

		public static DocumentMetadata OriginalMetadata(Document idDoc)
		{
			return new DocumentMetadata(idDoc, false);
		}

		public static string[] PropertyNames()
		{
			return Enum.GetNames(typeof(MtData));
		}

		/// <summary>
		/// Checks a file for changed original metadata.
		/// </summary>
		/// <param name="fileName">name of file to check</param>
		/// <param name="logDiffs">true to have the differences added to the log</param>
		/// <returns>string with the differences</returns>
		public static string CheckForChangedMetadata(string fileName, bool logDiffs)
		{
			string retval = "";
			// Opened as a copy so that comparison leaves the original file untouched.
			var idDoc = (Document)PAGlobal.IDApp.Open(fileName, false, idOpenOptions.idOpenCopy);
			bool hasChanged = false;
			string info = "";
			var metadata = Metadata(idDoc);
			var ometadata = OriginalMetadata(idDoc);
			// PropertyNames() is indexed from 0 while the enum starts at 1, hence i + 1.
			for (int i = 0; i < PropertyNames().Length; i++)
			{
				if (metadata[i + 1] != ometadata[i + 1])
				{
					var name = PropertyNames()[i];
					hasChanged = true;
					info += Environment.NewLine + "     " + name + "     " + ometadata[i + 1] + "     " + metadata[i + 1];
				}
			}

			try
			{
				idDoc.Close(InDesign.idSaveOptions.idAsk, Type.Missing, Type.Missing, false);
			}
			catch (COMException exc)
			{
				// Error code 2 during close is swallowed; any other COM error propagates.
				if (exc.ErrorCode != 2)
					throw;
			}

			if (hasChanged)
			{
				if (logDiffs)
					Trace.TraceInformation("##{0}", "# The document metadata for " + Path.GetFileName(fileName) + " has changed:" + info);
				retval = "The document metadata for " + Path.GetFileName(fileName) + " has changed:" + info;
			}

			return retval;
		}

		/// <summary>
		/// Gets or sets the metadata by type.
		/// </summary>
		/// <value>The metadata item by type.</value>
		public string this[MtData dataType]
		{
			get
			{
				var value = idDoc.MetadataPreferences.GetProperty(METADATA_NAMESPACE, BagName(dataType) + "/*[1]");
				// An empty value is stored as the "NullValue" marker, so reading it back yields ""
				// again.
				if (value == "NullValue")
					return "";
				return value;
			}

			set
			{
				if (value == "")
				{
					value = "NullValue";
				}
				var bagName = BagName(dataType);
				// Writing an unchanged value is skipped so the document is not marked as modified.
				if (value == idDoc.MetadataPreferences.GetProperty(METADATA_NAMESPACE, bagName + "/*[1]"))
					return;
				// The bag container is created before its first item is set.
				idDoc.MetadataPreferences.CreateContainerItem(METADATA_NAMESPACE, bagName, 1, idContainerType.idBag);
				idDoc.MetadataPreferences.SetProperty(METADATA_NAMESPACE, bagName + "/*[1]", value);
			}
		}

		/// <summary>
		/// Gets or sets the metadata by type.
		/// </summary>
		/// <value>The metadata item by type.</value>
		public string this[int dataType]
		{
			// No range check; an integer outside the enum still builds a bag name from the number.
			get => this[(MtData)dataType];

			set { this[(MtData)dataType] = value; }
		}

		private string BagName(MtData datatype)
		{
			// Current and original values live in separate bags keyed by the enum's integer value,
			// e.g. mtTopMargin gives "PubAssist_3" and "PubAssistOriginal_3". Renumbering or
			// inserting enum members breaks existing documents.
			return (current ? "PubAssist_" : "PubAssistOriginal_") + (int)datatype;
		}
	}
}
