using Paratext.Data;
using Paratext.Data.UsfmDiff;
using System;
using System.Xml;
using System.Collections.Generic;

namespace Paratext.Base.UsfmDiff
{
	/// <summary>
	/// This code converts a list of UsfmDiffToken into an XML document for later transformation
	/// into XHTML for HTML rendering. The XML does not have to be valid NSXML. For example, when
	/// a note start has no note end because the end is filtered because it is in a part of the
	/// Scripture segment of the diff that doesnt overlap with the displayed window, the note in
	/// the XML should have no note end.
	/// </summary>
	class DiffToXml
	{
		XmlWriter xmlw;
		DiffTokenOps dominantOp;
		DiffTokenOps recessiveOp;
		string dominantOpName;
		String recessiveOpName;
		string chapMarker = null;
		string paraMarker = null;
		string noteMarker = null;
		string noteEndMarker = null;
		string charMarker = null;
		string charEndMarker = null;


		/// <summary>
		/// The dominant op becomes an element with diffop and diffid attributes, while the
		/// recessive op becomes an empty text element holding the token's USFM.
		/// </summary>
		public DiffToXml(bool addDominant, String addOpName = "add", String removeOpName = "remove")
		{
			dominantOp = addDominant ? DiffTokenOps.Add : DiffTokenOps.Remove;
			recessiveOp= addDominant ? DiffTokenOps.Remove : DiffTokenOps.Add;
			dominantOpName = addDominant ? addOpName : removeOpName;
			recessiveOpName = addDominant ? removeOpName : addOpName;
		}

		public XmlDocument ConvertToXmlDocument(List<DiffToken> diffTokens)
		{
			XmlDocument document = new XmlDocument();
			using (var w = document.CreateNavigator().AppendChild())
			{
				Convert(diffTokens, w);
				w.Flush();
			}
			return document;
		}

		private void Convert(List<DiffToken> diffTokens, XmlWriter xmlw)
		{
			this.xmlw = xmlw;
			chapMarker = null;
			paraMarker = null;
			noteEndMarker = null;
			noteMarker = null;
			charMarker = null;
			xmlw.WriteStartElement("usx");
			// The diff tokens are used as UsfmTokens so one index works for both lists.
			var tokens = new List<UsfmToken>(diffTokens.Count);
			foreach (var diffToken in diffTokens)
			{
				tokens.Add(diffToken);
			}
			for (int i = 0; i < tokens.Count; i++)
			{
				UsfmToken token = tokens[i];
				DiffTokenOps op = diffTokens[i].Op;
				// Recessive tokens never open or close elements, so they cannot break the nesting
				// of the dominant side.
				if (op == recessiveOp)
				{
					xmlw.WriteStartElement("text");
					// I hope I never need the children of the recessive token. I think diff always works
					// on a flat token list where each token is a leaf token or a gap (an ok/retain group).
					xmlw.WriteAttributeString("diffid", diffTokens[i].Id);
					xmlw.WriteAttributeString("diffop", recessiveOpName);
					// The recessive token's USFM is stored as an attribute so the view can still
					// show what was there.
					xmlw.WriteAttributeString("difftext", token.ToUsfm(false, true));
					xmlw.WriteEndElement();
					continue;
				}

				// Unknown markers without closing behave like paragraph styles.
				bool noteAnonBehaveLikeChar = false;
				// Work out once, before any closing, whether an unknown marker acts like a
				// paragraph: no note is open and no closing marker follows.
				if (token.Type == UsfmTokenType.Unknown && noteMarker == null && GetCloseTag(diffTokens, i) == null)
				{
					noteAnonBehaveLikeChar = true;
				}

				// The first switch closes the open elements the new token ends, innermost first;
				// the second switch opens the token's element. Reordering them breaks the nesting.
				switch (token.Type)
				{
				// Chapter: unnestable, unclosable
				case UsfmTokenType.Book:
				case UsfmTokenType.Chapter:
					CloseCharStyle();
					CloseNoteStyle();
					CloseParaStyle();
					CloseChapStyle();
					break;
				// Para: unnestable, unclosable
				case UsfmTokenType.Paragraph:
					CloseCharStyle();
					CloseNoteStyle();
					CloseParaStyle();
					break;
				// Verse and Character: close the current character style
				case UsfmTokenType.Verse:
				case UsfmTokenType.Character:
					CloseCharStyle();
					break;
				// Note: unnestable, closable
				case UsfmTokenType.Note:
					CloseCharStyle();
					CloseNoteStyle();
					break;
				// End: closes the matching character or note style
				case UsfmTokenType.End:
					// An end marker closes the character style only if it matches the open one;
					// checking the character style before the note lets a character end inside a
					// note close just that character.
					if (token.Marker.Equals(charEndMarker))
					{
						CloseCharStyle();
					}
					else if (token.Marker.Equals(noteEndMarker))
					{
						// Observed seeing this in normal (not revision) Scripture from SUN/TDNT
						// texts. Apply the note ending here.
						CloseCharStyle();
						CloseNoteStyle();
					}
					else
					{
						// An end marker with nothing open to match is written as its own unmatched
						// element.
						xmlw.WriteStartElement("unmatched");
						xmlw.WriteAttributeString("marker", token.Marker);
						WriteDiffInfo(diffTokens[i]);
						xmlw.WriteEndElement();
					}
					break;
				// Unknown: like a paragraph when unclosed, otherwise like a character style
				case UsfmTokenType.Unknown:
					if (noteAnonBehaveLikeChar)
					{
						CloseCharStyle();
						CloseNoteStyle();
						CloseParaStyle();
					}
					else
					{
						CloseCharStyle();
					}
					break;
				default:
					break;
				}
				switch (token.Type)
				{
				// Chapter: unnestable, unclosable
				case UsfmTokenType.Book:
					// Book shares chapMarker with chapter, so a later chapter or book closes it.
					chapMarker = token.Marker;
					xmlw.WriteStartElement("book");
					xmlw.WriteAttributeString("code", token.Data);
					xmlw.WriteAttributeString("style", token.Marker);
					WriteDiffInfo(diffTokens[i]);
					break;
				case UsfmTokenType.Chapter:
					chapMarker = token.Marker;
					xmlw.WriteStartElement("chapter");
					xmlw.WriteAttributeString("number", token.Data);
					xmlw.WriteAttributeString("style", token.Marker);
					WriteDiffInfo(diffTokens[i]);
					break;
				// Verse: unnestable, unclosable
				case UsfmTokenType.Verse:
					xmlw.WriteStartElement("verse");
					xmlw.WriteAttributeString("number", token.Data);
					xmlw.WriteAttributeString("style", token.Marker);
					WriteDiffInfo(diffTokens[i]);
					// A verse is a milestone and is closed at once, so it never holds text.
					xmlw.WriteEndElement();
					break;
				// Para: unnestable, unclosable
				case UsfmTokenType.Paragraph:
					paraMarker = token.Marker;
					xmlw.WriteStartElement("para");
					xmlw.WriteAttributeString("style", paraMarker);
					WriteDiffInfo(diffTokens[i]);
					break;
				// Character: unnestable, closable
				case UsfmTokenType.Character:
					charMarker = token.Marker;
					charEndMarker = token.EndMarker;
					xmlw.WriteStartElement("char");
					xmlw.WriteAttributeString("style", charMarker);
					WriteDiffInfo(diffTokens[i]);
					// A closing marker that is part of the same change carries its diff id, so the
					// XSLT can mark the closing as changed too.
					DiffToken closeToken = GetCloseTag(diffTokens, i);
					if (closeToken == null)
					{
						// With no closing marker, the char element is flagged as unclosed; it
						// still ends when the next char, note, paragraph or chapter starts.
						xmlw.WriteAttributeString("closed", "false");
					}
					else if (closeToken.Op == dominantOp)
					{
						xmlw.WriteAttributeString("closediffop", dominantOpName);
						xmlw.WriteAttributeString("closediffid", closeToken.Id);
					}
					break;
				// Note: unnestable, closable
				case UsfmTokenType.Note:
					noteMarker = token.Marker;
					noteEndMarker = token.EndMarker;
					xmlw.WriteStartElement("note");
					xmlw.WriteAttributeString("style", noteMarker);
					xmlw.WriteAttributeString("caller", token.Data);
					WriteDiffInfo(diffTokens[i]);
					closeToken = GetCloseTag(diffTokens, i);
					if (closeToken == null)
					{
						xmlw.WriteAttributeString("closed", "false");
					}
					else if (closeToken.Op == dominantOp)
					{
						xmlw.WriteAttributeString("closediffop", dominantOpName);
						xmlw.WriteAttributeString("closediffid", closeToken.Id);
					}
					break;
				// Unknown: paragraph or character, marked with unknown status
				case UsfmTokenType.Unknown:
					if (noteAnonBehaveLikeChar)
					{
						paraMarker = token.Marker;
						xmlw.WriteStartElement("para");
						xmlw.WriteAttributeString("style", paraMarker);
						WriteDiffInfo(diffTokens[i]);
					}
					else
					{
						charMarker = token.Marker;
						charEndMarker = token.EndMarker;
						xmlw.WriteStartElement("char");
						xmlw.WriteAttributeString("style", charMarker);
						WriteDiffInfo(diffTokens[i]);
						closeToken = GetCloseTag(diffTokens, i);
						if (closeToken == null)
						{
							xmlw.WriteAttributeString("closed", "false");
						}
						else if (closeToken.Op == dominantOp)
						{
							xmlw.WriteAttributeString("closediffop", dominantOpName);
							xmlw.WriteAttributeString("closediffid", closeToken.Id);
						}
					}
					// Written after the branch so it goes on whichever para or char element was
					// just opened.
					xmlw.WriteAttributeString("status", "unknown");
					break;
				case UsfmTokenType.Text:
					// Unchanged text is written bare; only dominant-side text is wrapped so it can
					// be styled.
					if (op == dominantOp)
					{
						xmlw.WriteStartElement("text");
						WriteDiffInfo(diffTokens[i]);
						xmlw.WriteString(token.Text);
						xmlw.WriteEndElement();
					}
					else
					{
						xmlw.WriteString(token.Text);
					}
					break;
				// milestone
				case UsfmTokenType.Milestone:
				case UsfmTokenType.MilestoneEnd:
					xmlw.WriteStartElement("ms");
					xmlw.WriteAttributeString("style", token.Marker);
					xmlw.WriteAttributeString("status", token.Type == UsfmTokenType.Milestone ? "start" : "end");
					if (token.Attributes != null)
					{
						foreach (NamedAttribute attr in token.Attributes)
						{
							// Milestone attributes are copied as they stand; a name that clashes
							// with style, status or the diff attributes produces a duplicate
							// attribute.
							xmlw.WriteAttributeString(attr.Name.InternalValue, attr.Value);
						}
					}
					WriteDiffInfo(diffTokens[i]);
					xmlw.WriteEndElement();
					break;
				default:
					break;
				}
			}
			// Close any elements still open, innermost first, before ending the usx root.
			CloseCharStyle();
			CloseNoteStyle();
			CloseParaStyle();
			CloseChapStyle();
			xmlw.WriteEndElement();
		}

		void CloseChapStyle()
		{
			if (chapMarker != null)
			{
				chapMarker = null;
				xmlw.WriteEndElement();
			}
		}

		void CloseParaStyle()
		{
			if (paraMarker != null)
			{
				paraMarker = null;
				xmlw.WriteEndElement();
			}
		}

		void CloseNoteStyle()
		{
			if (noteMarker != null)
			{
				noteMarker = null;
				noteEndMarker = null;
				xmlw.WriteEndElement();
			}
		}

		void CloseCharStyle()
		{
			if (charMarker != null)
			{
				charMarker = null;
				charEndMarker = null;
				xmlw.WriteEndElement();
			}
		}


		void WriteDiffInfo(DiffToken diffToken)
		{
			if (diffToken.Op == dominantOp)
			{
				xmlw.WriteAttributeString("diffop", dominantOpName);
				xmlw.WriteAttributeString("diffid", diffToken.Id);
			}
		}

		/// <summary>
		/// Looks ahead for the end marker that closes the note or character at index, skipping
		/// recessive tokens. It stops at any token that would end the style anyway and returns null
		/// then. Any other token type throws.
		/// </summary>
		DiffToken GetCloseTag(List<DiffToken> tokens, int index)
		{
			if (((UsfmToken)tokens[index]).Type == UsfmTokenType.Note)
			{
				for (int i = index + 1; i < tokens.Count; i++)
				{
					if (tokens[i].Op != recessiveOp)
					{
						switch (((UsfmToken)tokens[i]).Type)
						{
						case UsfmTokenType.Book:
						case UsfmTokenType.Chapter:
						case UsfmTokenType.Verse:
						case UsfmTokenType.Paragraph:
						// A note cannot contain another note, a paragraph or a verse, so reaching
						// one means this note has no closing marker.
						case UsfmTokenType.Note:
							return null;
						case UsfmTokenType.End:
							if (((UsfmToken)tokens[i]).Marker.Equals(((UsfmToken)tokens[index]).EndMarker))
							{
								return tokens[i];
							}
							break;
						}
					}
				}
				return null;
			}
			if (((UsfmToken)tokens[index]).Type == UsfmTokenType.Character || ((UsfmToken)tokens[index]).Type == UsfmTokenType.Unknown)
			{
				for (int i = index + 1; i < tokens.Count; i++)
				{
					if (tokens[i].Op != recessiveOp)
					{
						switch (((UsfmToken)tokens[i]).Type)
						{
						case UsfmTokenType.Book:
						case UsfmTokenType.Chapter:
						case UsfmTokenType.Verse:
						case UsfmTokenType.Paragraph:
						case UsfmTokenType.Character:
						case UsfmTokenType.Note:
						case UsfmTokenType.Unknown:
							return null;
						case UsfmTokenType.End:
							if (((UsfmToken)tokens[i]).Marker == ((UsfmToken)tokens[index]).EndMarker)
							{
								return tokens[i];
							}
							// Here we address the phenomenon of finding a note-end token when by
							// the book scripture grammar its missing and would be handed by
							// the character parse rule, see [Test]Diff20. The note parsing is
							// looking quite ahead of it here. Possibly we're retaining the underline
							// for longer than we should. But leave that up to this algorithm here.
							if (noteEndMarker != null && ((UsfmToken)tokens[i]).Marker == noteEndMarker)
							{
								return null;
							}
							break;
						}
					}
				}
				return null;
			}
			throw new ArgumentException("Token not character or note");
		}
	}
}
