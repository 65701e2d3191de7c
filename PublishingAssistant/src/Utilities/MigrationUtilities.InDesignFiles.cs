using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using PublishingAssistant.Extensions;
using PublishingAssistant.Illustrations;
using PublishingAssistant.PAForms;
using PublishingAssistant.Utilities.Migration;
using Paratext.Data;
using System.Runtime.InteropServices;
using InDesign;
using NetLoc;
using Paratext.Data.Languages;
using PtxUtils;
using PublishingAssistant;
using SIL.Linq;
using SIL.Scripture;

#pragma warning disable 1587 // **** Enforce Code Analysis rules
#pragma warning disable 1591 // **** Enforce Code Analysis rules
#pragma warning restore 1587 // **** Enforce Code Analysis rules
#pragma warning restore 1591 // **** Enforce Code Analysis rules

namespace PublishingAssistant.Utilities
{
	public partial class MigrationUtilities
	{
		private static void MigrateIDFiles(MigrationJob sourceJob, string newJobName, ScrText newProject,
			List<string> idDocPaths, IDApplicationVersion idversion, ProgressForm progressForm, Dictionary<string, string> documentGuids)
		{
			// Each document gets an equal share of a 1000-unit progress range. Math.Max keeps an
			// empty list from dividing by zero: with 4 documents each gets 250.
			double increment = 1000.0 / Math.Max(1, idDocPaths.Count);
			Job newJob = new Job(newJobName, newProject);
			// NB: related code for all this is probably also in FixFileNames or CommitFileNameChanges but this is the 'last' step in migration so it should be complete
			for (int docIndex = 0; docIndex < idDocPaths.Count; docIndex++)
			{
				string docPath = idDocPaths[docIndex];
				InDesign.Document idDoc = null;
				try
				{
					ErrorUtils.LogParameters("docPath", docPath);

					// Open the document
					idDoc = IDUtilities.OpenAndRelinkIDDocument(docPath);

					// TE-8562:  build original metadata
					PADocPreferences.BackupOriginalMetadata(idDoc);

					// Grab document metadat through document preferences
					DocumentMetadata docMetadata = DocumentMetadata.Metadata(idDoc);
					string fileName = idDoc.Name;
					string bookCode = "";
					// The book code is characters 2 to 4 of the document name. It is taken only
					// when the name has at least 10 characters, so "xxABCyy.indd" gives "ABC".
					// Shorter names leave it empty, and AddBookIdToIllustrationLabels then does
					// nothing.
					if (fileName.Length >= 4 + 2 + 4)
						bookCode = fileName.Substring(2, 3);

					if (sourceJob.JobCreatedVersion < JobCreatedTypes.PA6)
					{
						if (sourceJob.JobCreatedVersion < JobCreatedTypes.PA2)
						{
							// Create the marker-specific notes and colors
							IDUtilities.CreateNoteErrorColor(idDoc);
						}

						string idFileName = StringUtilities.EnsureNotEndsWith(Path.GetFileName(docPath.ToLowerInvariant()), ".indd");
						string migrateFromDataVersion = docMetadata[MtData.mtPADataVersion];
						if (string.IsNullOrEmpty(migrateFromDataVersion))
						{
							// There's no data version in the metadata; use the known migration version (v4 and before only)
							migrateFromDataVersion = SourceVersionToString(sourceJob.JobCreatedVersion);
						}

						bool isCJKLayout = docMetadata[MtData.mtCJKLayout] == "Horizontal" ||
										   docMetadata[MtData.mtCJKLayout] == "Vertical";

						// Create TocFrame object style if necessary
						var tocFrameStyle = IDUtilities.CreateNewObjectStyle("TocFrame", idDoc);
                        tocFrameStyle.TextFramePreferences.IgnoreWrap = true;
						tocFrameStyle.EnableTextFrameGeneralOptions = true;

                        // Rename the first layer (the idml importer makes a layer called Layer1, which isn't a great name).
						idDoc.Layers.IDFirst().Name = "PAContent";
						var noteshelperLayer = IDUtilities.EnsureLayerExists(idDoc, "PAHidden");

						// Apply text wrap option settings to header and footer objects
						// 1. Create HeaderFooter object style
						var headerFooterObjStyle = IDUtilities.CreateNewObjectStyle("HeaderFooterFrame", idDoc);
						var refHeaderFrameStyle = idDoc.ObjectStyles.IDItemOrNull("ReferenceHeaderFrame");
						if (refHeaderFrameStyle != null) headerFooterObjStyle.BasedOn = refHeaderFrameStyle;
                        
						// 2. Create Header object style
						var headerObjStyle = IDUtilities.CreateNewObjectStyle("HeaderFrame", idDoc);
						headerObjStyle.BasedOn = headerFooterObjStyle;

						// 3. Create Footer object style
						var footerObjStyle = IDUtilities.CreateNewObjectStyle("FooterFrame", idDoc);
						footerObjStyle.BasedOn = headerFooterObjStyle;

						FixDiglotStoryLabels(idDoc, docMetadata);

						// Find paragraph styles
						var defaultPStyle = IDUtilities.EnsureParagraphStyleExists("id", idDoc, "default");

						// Find conditions
						var hiddenChapter = IDUtilities.EnsureConditionExists(idDoc, "HiddenChapter");
						var hiddenNote = IDUtilities.EnsureConditionExists(idDoc, "HiddenNote");
						var hiddenIllustration = IDUtilities.EnsureConditionExists(idDoc, "HiddenIllustration");
						var hiddenField = IDUtilities.EnsureConditionExists(idDoc, "HiddenField");
						var hiddenNumber = IDUtilities.EnsureConditionExists(idDoc, "HiddenNumber");
						var hiddenAttribute = IDUtilities.EnsureConditionExists(idDoc, "HiddenAttribute");

						// Remove any braces from metadata
						RemoveAllBracesFromMetadata(docMetadata);

						// Map old enumerated values to new ones
						UpdateDocumentMetadataEnums(idDoc, migrateFromDataVersion);

						// Add PA 7.0 metadata values
						AddPA70MetadataValues(sourceJob, docMetadata, idDoc, newProject, newJobName, documentGuids);

						PADocPreferences prefs = new PADocPreferences(newProject, idDoc, false, false, new Job(newJobName, newProject));
						
						if (sourceJob.JobCreatedVersion <= JobCreatedTypes.PA3)
						{
							// Fills the required InDesign version from the file's own version only
							// when it is still empty.
							if (prefs.RequiredIDVersion == "")
								prefs.RequiredIDVersion = new IDApplicationVersion(IDFileVersionChecker.GetIdFileVersion(idDoc.FullName)).ReleaseName;

							UpdateBookNamesInDocument(newProject, idDoc, prefs);
                            
							UpdateHeaderMetaDataInDocument(UpdateNumberScriptsInDocument(sourceJob.ProjectDirectory, prefs),
								prefs, sourceJob.JobCreatedVersion, docMetadata);

							// Page-number frames, figure references and diglot widths are fixed
							// only when headers were actually converted.
							if (ConvertHeaders(prefs.RTL, idDoc, prefs))
							{
								RemoveMasterPgNumFrame(idDoc);
								FixShowFigReference(prefs);
								FixDiglotColumnWidth(prefs);
							}
							
							SBMigrationUtilities.UpdatePA40SBGroupNames(sourceJob, idDoc, newProject, newJobName, prefs);
						}
						else
						{
							// Code for 4.1 - 6.0
							// Update header object styles
							ChangeHeaderObjectStyles(idDoc);
						}

						ChangeIntroductionObjectStyle(idDoc);

						// Counts ranges across all stories, including empty ones that are filtered
						// out below, so progress may not reach the full share.
						int totalExpectedChanges = idDoc.Stories.IDToEnumerable().Sum(s => s.TextStyleRanges.Count);
						// Each text style range counts twice, once while the list is read and once
						// while it is processed. That is why the divisor is 2 * total. With an
						// increment of 250 and 100 ranges, each step is 1.25.
						double percentExpectedChangeComplete = increment / Math.Max(1, 2 * totalExpectedChanges);
						double storyBeginningWorkPercentComplete = docIndex * increment;
						var stories = idDoc.Stories.IDToList().Where(x => x.IDContents().Trim().Length > 0).ToList();

						foreach (InDesign.Story story in stories)
						{
							// Renames special book codes in story labels, matching only where the
							// code is followed by an underscore and ignoring case.
							foreach (KeyValuePair<string, string> pair in specialBookRenamingDictionary)
								story.Label = story.Label.Replace(pair.Key +'_', pair.Value + '_', StringComparison.OrdinalIgnoreCase);

							// Do not track changes to get appliedCharacterStyle updated in all type of versions of updating the project
							story.TrackChanges = false;

							// find_index and oldMtfn restart for every story, so the marker
							// numbering is per story.
							int find_index = 0;
							var oldMtfn = "";
							var firstCharacter = story.Characters.IDFirst();
							// A story whose first character is an object replacement character
							// gets the document's first character style, with character overrides
							// cleared.
							if (firstCharacter.IDSafeContents() == "￼")
							{
								firstCharacter.ApplyCharacterStyle(story.IDParent().CharacterStyles.IDFirst());
								firstCharacter.ClearOverrides(InDesign.idOverrideType.idCharacterOnly);
							}

							// Remove extra character style character (TE-6454)
							if (story.IDContents().EndsWith("\u0008 ", StringComparison.Ordinal))
								story.Characters.IDLast().Delete();
							if (sourceJob.JobCreatedVersion <= JobCreatedTypes.PA3)
							{
								// PA4 stylesheet updates mt space before peripheral to separator content as well (TE-9856)
								if (story.Paragraphs.Count > 0)
								{
									var firstParagraph = story.Paragraphs.IDFirst();
									if (firstParagraph.IDAppliedParagraphStyle().Name == "mt space before" && firstParagraph.IDContents().Trim() == "peripheral")
									{
										// The lowercase file name without ".indd" is uppercased.
										// Only names that appear as a value in the renaming
										// dictionary are rewritten. The paragraph keeps its return
										// and gets the name minus its first two characters.
										var bookCodeOfOldP15File = idFileName.ToUpper();
										if (specialBookRenamingDictionary.ContainsValue(bookCodeOfOldP15File))
										{
											firstParagraph.Characters.IDToList().Where(x => x.IDContents() != "\r").ForEach(x => x.Delete());
											firstParagraph.InsertionPoints.IDFirst().Contents = bookCodeOfOldP15File.Substring(2);
										}
										else
											Trace.TraceInformation("### The filename was not in the renaming dictionary for a PA4 job with an old peripheral mt space before: " + bookCodeOfOldP15File);
									}

								}
							}
							// Modify each text style range of the story
							var textStyleRanges = story.TextStyleRanges.IDToList(progressForm, 4 + (int)Math.Floor(storyBeginningWorkPercentComplete),
								4 + (int)Math.Floor(storyBeginningWorkPercentComplete + story.TextStyleRanges.Count * percentExpectedChangeComplete), false);
							for (int i = 0; i < textStyleRanges.Count; i++)
							{
								var tsr = textStyleRanges[i];
								// The offset of 4 and the (Count + i) term place this range's
								// processing step after the reading pass that IDToList reported
								// above.
								progressForm.ProgressSetValue(4 + (int)Math.Floor(storyBeginningWorkPercentComplete + (textStyleRanges.Count + i) * percentExpectedChangeComplete));
								var charStyleName = tsr.IDAppliedCharacterStyle().Name.ToLowerInvariant().EnsureNotEndsWith("_diglot");
								var toCopyPStyleName = tsr.IDAppliedParagraphStyle().Name;
								var paraStyleName = toCopyPStyleName.ToLowerInvariant().EnsureNotEndsWith("_diglot");
								switch (paraStyleName)
								{
									case "periph":
									case "usfm":
									case "h":
									case "id":
									case "ie":
										// Migrate all these to hidden field marker type text
										if (tsr.Paragraphs.Count > 0)
										{
											var text = tsr.IDContents();
											ReplaceParagraphWithConditionalText(tsr.Paragraphs.IDFirst(), hiddenField,
												string.Format("{0:D6}:{1:D6}:Field:{2}:{3}", find_index, ++find_index, paraStyleName, text));
										}
										break;

									case "toc1":
										// Special handling
										var tocText = tsr.IDContents().Trim();
										// Pads the entry to at least five tabs, which is six
										// tab-separated columns. An entry that already has more
										// tabs is left as it is.
										var tabCount = tocText.Split('\t').Length - 1;
										while (tabCount < 5)
										{
											tocText += '\t';
											tabCount++;
										}
										ReplaceParagraphWithConditionalText(tsr.Paragraphs.IDFirst(), hiddenField,
											string.Format("{0:D6}:{1:D6}:Field:{2}:{3}", find_index, ++find_index, paraStyleName, tocText));

										// Put the first two columns of non-diglot entries into a hidden toc frame
										if (toCopyPStyleName.EndsWith("_diglot", StringComparison.OrdinalIgnoreCase))
											break;
										// Captures the first two tab-separated columns. The match
										// always succeeds because both parts may be empty, so the
										// check below never stops an entry.
										var tocMatch = Regex.Match(tocText, "^([^\\t]*\\t[^\\t]*)");
										if (!tocMatch.Success)
											break;
										var tocEntry = tocMatch.Groups[1].Value;
										// Falls back to the page of the story's first character.
										// If neither lies on a page, the frame is on the
										// pasteboard and the document is rejected.
										var tocPage = IDUtilities.MyParentPage(tsr) ?? IDUtilities.MyParentPage(story.Characters.IDFirst());
										if (tocPage == null)
											throw new InvalidPADataException("This document cannot be migrated because it has a frame on the pasteboard.",
												Localizer.Str("This document cannot be migrated because it has a frame on the pasteboard."));
										IDTextFrame hiddenTocFrame = SetupHiddenTextFrame(idDoc, tocPage, noteshelperLayer, prefs, tocFrameStyle);
										hiddenTocFrame.Contents = tocEntry;
										hiddenTocFrame.Paragraphs.IDFirst().AppliedParagraphStyle = IDUtilities.EnsureParagraphStyleExists("toc", idDoc, "default");
										break;

									case "mt space before":
										// Convert these to empty 'mt space before' blank lines with Field id conditional text
										var idText = tsr.IDContents();
										var possibleNullObjet = tsr.InsertionPoints.IDFirst();
										possibleNullObjet.Contents = "\r";
										// Inserting a return before the range splits off a new
										// paragraph that keeps the original style. The trailing
										// paragraph is then reset to default and turned into the
										// hidden Field id marker.
										possibleNullObjet.AppliedParagraphStyle = story.IDParent().ParagraphStyles.IDItem(toCopyPStyleName);
										var emptyP = tsr.Paragraphs.IDLast();
										emptyP.AppliedParagraphStyle = defaultPStyle;
										ReplaceParagraphWithConditionalText(emptyP, hiddenField,
											string.Format("{0:D6}:{1:D6}:Field:id:{2}", find_index, ++find_index, idText));
											// Keep the original of mt space before to have correct text wrapping if inserting missing books
										break;

									default:
										// Process the character styles
										switch (charStyleName)
										{
											case "hiddenchapter":
												// Chapter Marker type
												var chapterText = tsr.IDContents().EnsureNotStartsWith("-");
												// A repeated chapter marker identical to the last
												// one is emptied and skipped, so each chapter is
												// converted once.
												if (chapterText == oldMtfn)
												{
													// For a verse at the end of a chapter, PA2.0 leaves both a begining of chapter and end of chapter marker at the end of the chapter,
													// PA provides clean up after the upgrade process. TE-8052
													tsr.Contents = "";
													continue;
												}
												var chapterInfo = chapterText.Split('|');
												// The marker must have at least three '|' fields, or
												// this index throws. A third field that is not a
												// valid book ID is looked up by its default header
												// in the document's book name info. If no entry
												// matches, it is kept unchanged.
												var oldBookCode = chapterInfo[2];
												if (!Canon.IsBookIdValid(oldBookCode))
												{
													var oldBookNameStruct = new DocBookNameData(docMetadata[MtData.mtBookNameInfos]);
													foreach (var info in oldBookNameStruct.ValueEnumerator)
													{
														if (info.DefaultHeader == oldBookCode)
														{
															oldBookCode = info.Code;
															break;
														}
													}
													chapterInfo[2] = oldBookCode;
												}

												// Two empty trailing fields are appended to the
												// rejoined chapter data.
												var newMetaData = string.Join("|", chapterInfo) + "||";
												oldMtfn = chapterText;
												ReplaceTsrWithConditionalText(tsr, hiddenChapter,
													string.Format("{0:D6}:{1:D6}:Chapter:v:{2}", find_index, ++find_index, newMetaData));
												break;

											case "hiddennumber":
												// Page markers & verses (starts with a book code)
												var tsrContents = tsr.IDContents();
												ReplaceTsrWithConditionalText(tsr, hiddenNumber,
													string.Format("{0:D6}:{1:D6}:Number::{2}", find_index, ++find_index, tsrContents));
												break;

											case "hidden_nb":
												// nb
												ReplaceTsrWithConditionalText(tsr, hiddenField,
													string.Format("{0:D6}:{1:D6}:Field:nb:", find_index, ++find_index));
												break;

											case "fig":
												// Illustration marker type
												string contents = tsr.IDContents();
												// Only 8-field markers are reparsed into the newer
												// form. If parsing fails, the contents stay as they
												// were.
												if (contents.Split('|').Length == 8)
												{
													// Update old EPS files
													Usfm2Illustration ill = new Usfm2Illustration(contents);
													if (ill.Parse())
														contents = ill.ToUsfm3String();
												}

												// Inserts the book code after the first character,
												// so "\fig|..." becomes "\figGEN|..." when the code
												// is "GEN". Empty contents would throw here.
												contents = contents[0] + bookCode + contents.Substring(1);

												ReplaceTsrWithConditionalText(tsr, hiddenIllustration,
													string.Format("{0:D6}:{1:D6}:Illustration::{2}", find_index, ++find_index, contents));
												break;

											case "hiddenglossary":
												// Attribute marker type
												var gContent = tsr.IDContents();
												ReplaceTsrWithConditionalText(tsr, hiddenAttribute, 
													string.Format("{0:D6}:{1:D6}:Attribute:w:{2}", find_index, ++find_index, gContent));
												break;

											case "noteid":
												// Notes
												var noteid = tsr.IDContents();
												// The key is everything after the first underscore,
												// or the whole string if there is none, because
												// IndexOf returns -1.
												var noteKey = noteid.Substring(noteid.IndexOf("_", StringComparison.Ordinal) + 1);
												ReplaceTsrWithConditionalText(tsr, hiddenNote,
													string.Format("{0:D6}:{1:D6}:Note:{2}:{3}", find_index, ++find_index, noteKey.Left(-4), noteid));
												break;

											case "notetext":
												var notetext = tsr.IDContents();
												ReplaceTsrWithConditionalText(tsr, hiddenNote,
													string.Format("{0:D6}:{1:D6}:Note:{2}:{3}", find_index, ++find_index, notetext.Left(-4), notetext));
												break;

											case "vsp":
												// Remove vsps in CJK layouts
												if (isCJKLayout)
													tsr.Delete();
												break;

											case "wordjoiner":
												tsr.Delete();
												break;

											default:
												// Character styles that are not listed are left
												// untouched.
												continue;
										}
										break;
								}
							}

							// Moves the story's start past both passes over its ranges, matching
							// the doubled count used to build percentExpectedChangeComplete.
							storyBeginningWorkPercentComplete += 2 * textStyleRanges.Count * percentExpectedChangeComplete;
							story.TrackChanges = true;
						}
						// Hide all marker-specific conditions
						TextMetadataUtilities.SetConditionalTextVisibility(idDoc, false);
					}

					// Update v3 notes styles
					var xParaStyle = idDoc.ParagraphStyles.IDItemOrNull("x");
					// Chains x_first -> x and f_x_padding -> x_first only when an "x" style
					// exists. Missing styles are created based on the named parent.
					if (xParaStyle != null)
					{
						var xFirstParaStyle = IDUtilities.EnsureParagraphStyleExists("x_first", idDoc, "x");
						xFirstParaStyle.NextStyle = xParaStyle;
						var annotationParaStyle = IDUtilities.EnsureParagraphStyleExists("f_x_padding", idDoc, "defaultNotes");
						annotationParaStyle.NextStyle = xFirstParaStyle;
					}

					// Update v3 footnotes styles
					var fParaStyle = idDoc.ParagraphStyles.IDItemOrNull("f");
					// f_first is chained to f only when an "f" style exists.
					if (fParaStyle != null)
					{
						var fFirstParaStyle = IDUtilities.EnsureParagraphStyleExists("f_first", idDoc, "f");
						fFirstParaStyle.NextStyle = fParaStyle;
					}

					// Add per doc related info to doc meta data: data version, program Version and PA project Name, ID version
					docMetadata[MtData.mtPADataVersion] = PAGlobal.AppDataVersion;
					docMetadata[MtData.mtPAProgramVersion] = PAGlobal.AppVersion;
					docMetadata[MtData.mtProjectName] = newProject.Name;
					docMetadata[MtData.mtProjectGuid] = newProject.Guid.Id;
					docMetadata[MtData.mtIDVersion] = idversion.ReleaseName;

					// Add book ID to illustration labels (TE-8957)
					AddBookIdToIllustrationLabels(idDoc, bookCode);	
																	
					// Save changes
					idDoc.Save(docPath);
				}
				catch (NotPAFileException)
				{
					// This isn't a PA Document.  What should we do with it?
					string messageToTranslate = string.Format(
						"It appears that \"{0}\" is not a Publishing Assistant document because the " +
						"import files are missing. It cannot be migrated. Would you like " +
						"Publishing Assistant to include it in the new job without migrating it?",
						idDoc.Name);
					string localizedMessage = string.Format(Localizer.Str(
						"It appears that \"{0}\" is not a Publishing Assistant document because the " +
						"import files are missing. It cannot be migrated. Would you like " +
						"Publishing Assistant to include it in the new job without migrating it?"),
						idDoc.Name);
					DialogResult response = WarningForm.ShowWarning(messageToTranslate,
						localizedMessage, Localizer.Str("Migrate documents"), MessageBoxButtons.YesNoCancel, newJob,
						WarningForm.WarningKey.MigrateNonIDDocuments);
					// Cancel aborts the whole migration. No deletes the file. Yes saves it
					// unmigrated.
					if (response == DialogResult.Cancel)
					{
						// Cancel the build
						throw new QuietPACancel("The user decided to abort the migration.", null);
					}
					else if (response == DialogResult.No)
					{
						// delete the brutalized file (this might or might not actually be an InDesign .indd file)
						string fullname = idDoc.FullName;
						idDoc.Close(InDesign.idSaveOptions.idAsk);
						FileUtilities.DeleteWithDelays(fullname);
					}
					else if (response == DialogResult.Yes)
					{
						// The user said go ahead and keep it (TE-9449)
						idDoc.Save(docPath);
					}
				}
			}
		}
		
		// Check story contents and add bookId to picture labels that don't already contain it.
		private static void AddBookIdToIllustrationLabels(InDesign.Document idDoc, string bookId)
		{
			if (idDoc.AllGraphics.Count == 0)
				return;
			if (string.IsNullOrEmpty(bookId))
				return;

			// Iterates in reverse so labels can be changed while walking the collection.
			foreach (object o in idDoc.AllGraphics.IDToEnumerableReversed())
			{
				if (IllustrationUtilities.IsKnownImageType(o))
				{
					var ig = IDUtilities.IDParentUntilClassEncountered<InDesign.Group>(o);
					if (ig != null)
					{
						var label = IDO.Label(o);
						// TE-8957 The label of the image (graphic, photo, etc) could be missing/blank.
						if (string.IsNullOrEmpty(label))
						{
							// When the graphic has no label, the last matching "fig" rectangle
							// name or text frame label in the group is used.
							foreach (var pi in ig.AllPageItems.IDToEnumerable())
							{
								InDesign.Rectangle imageBounds = pi as InDesign.Rectangle;
								if (imageBounds != null)
								{
									if (imageBounds.Name.StartsWith("fig", StringComparison.Ordinal))
										label = imageBounds.Name;
								}
								else
								{
									TextFrame imageText = pi as TextFrame;
									if (imageText != null)
									{
										if (imageText.Label.StartsWith("fig", StringComparison.Ordinal))
											label = imageText.Label;
									}
								}
							}
						}
						if (!string.IsNullOrEmpty(label))
						{
							// Labels shorter than 10 characters are taken to lack the book ID,
							// which is inserted after the first three characters: "fig12" with
							// "GEN" becomes "figGEN12". Longer labels are copied unchanged.
							if (label.Length < 10)
								label = label.Substring(0, 3) + bookId + label.Substring(3);
							// Add the book ID to the labels of all bounding boxes (including text boxes) of the illustration.
							foreach (object pi in ig.AllPageItems.IDToEnumerable())
							{
								if (IllustrationUtilities.IsKnownImageType(pi))
									IDO.SetLabel(pi, label);
								else
								{
									InDesign.Rectangle imageBounds = pi as InDesign.Rectangle;
									if (imageBounds != null)
										imageBounds.Name = label;
									else
									{
										TextFrame imageText = pi as TextFrame;
										if (imageText != null)
											imageText.Label = label;
									}
								}
							}
						}
					}
				}
			}
		}

		private static void ChangeIntroductionObjectStyle(InDesign.Document doc)
		{
			// Add text wrap option to Intro object style if it's not set
			var introObjStyle = doc.ObjectStyles.IDItemOrNull("IntroFrame");
			if (introObjStyle != null)
			{
				// Turn on text wrap option
				if (!introObjStyle.EnableTextWrapAndOthers) introObjStyle.EnableTextWrapAndOthers = true;
				// Change a text wrap mode of none to bounding box text wrap
				if (introObjStyle.TextWrapPreferences.TextWrapMode == InDesign.idTextWrapModes.idNone)
				{
					introObjStyle.TextWrapPreferences.TextWrapMode = InDesign.idTextWrapModes.idBoundingBoxTextWrap;
				}
			}
		}

		private static void Update61NoteStyle(InDesign.Document doc, DocumentMetadata dmt, string defaultBIS)
		{
			// For notes only, if InsetSpacing bottom value is 0, reset it to the value of Metadata-DocDefaultNoteBIS
			var noteObjStyle = doc.ObjectStyles.IDItemOrNull("NoteFrame");
			if (noteObjStyle != null
				&& noteObjStyle.EnableTextFrameGeneralOptions
				&& noteObjStyle.TextFramePreferences.IDInsetSpacing()[2] == 0)
			{
				// build a map of frames where the style is used with their original InsetSpacings and geometric bounds
				var tfMap = new Dictionary<IDTextFrame, Tuple<double[], double[]>>();
				// Insets and bounds are recorded before the style changes, because changing the
				// style resizes the frames that use it.
				foreach (IDTextFrame tf in doc.TextFrames.IDToList())
				{
					var tfStyle = tf.AppliedObjectStyle;
					if (tfStyle != null && tfStyle.Id == noteObjStyle.Id)
						tfMap[tf] = new Tuple<double[], double[]>(tf.TextFramePreferences.IDInsetSpacing(), tf.IDGeometricBounds());
				}
				// conver the default insetSpacing in the doc.
				double insetSpacingBottom = UnitUtilities.ConvertStringValueToUnits(
					defaultBIS,
					MeasuringUnits.MuMillimeters,
					MeasuringUnits.MuRulerUnits,
					2, // insetSpacingBottom
					doc);

				// while updating the style, geometric bounds of the frames are also updated
				noteObjStyle.TextFramePreferences.InsetSpacing =
					new object[] {
						noteObjStyle.TextFramePreferences.IDInsetSpacing()[0],
						noteObjStyle.TextFramePreferences.IDInsetSpacing()[1],
						insetSpacingBottom,
						noteObjStyle.TextFramePreferences.IDInsetSpacing()[3]
					};
				// reset the geometric bounds with the original
				foreach (var item in tfMap)
				{
					// Restores each frame's own insets and bounds, so only the style's default
					// changes.
					item.Key.TextFramePreferences.InsetSpacing = item.Value.Item1;
					item.Key.GeometricBounds = item.Value.Item2;
				}
			}
		}
	}
}
