/*
 * Parses one tagged-text style definition line into a kind, a name and a feature dictionary, and
 * writes it back in the same tag syntax, optionally re-escaping selected values. Styles point at
 * their parent through a BasedOn feature. The inheritance helpers walk that chain through a
 * caller-supplied name-to-style dictionary to resolve single values or whole feature sets.
 * MergeFeature edits features in place, and the placeholders *none* and *default* delete a feature
 * so the parent's value shows through. For tags a style does not set, GetImplicitValue reads the
 * matching property from the document's paragraph style of the same name and formats it as tagged
 * text; unmapped tags and values are traced and answered with *default*.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using PublishingAssistant.Extensions;
using PublishingAssistant.Utilities;
using PtxUtils;

namespace PublishingAssistant
{
    /// <summary>
    /// One parsed style definition. Instances come only from Create or CreateWithUnescapedFeatures
    /// because the constructor is private. The Features dictionary is the single store that output,
    /// inheritance and merging all read and write.
    /// </summary>
    public class TaggedTextStyle
    {
        /// <summary>
        /// The kind flags are set from the definition's opening tag, compared case-insensitively.
        /// The four prefixes differ, so at most one flag is true. A definition matching none of
        /// them leaves all four false, and StyleDefiner then writes it back as DefineVariable.
        /// </summary>
        public bool IsParagraph;
        public bool IsCharacter;
        public bool IsCondition;
        public bool IsVariable;
        /// <summary>
        /// The name as written after the colon of the opening tag, with tagged-text escapes
        /// removed. It is the key other styles use in their BasedOn value, and the name looked up
        /// among the document's paragraph styles.
        /// </summary>
        public string StyleName;
        /// <summary>
        /// Becomes true when the parsed definition carried a required or Required feature, or when
        /// MergeFeature later receives any feature name containing "required" in any case. Those
        /// marker features themselves are never kept in Features.
        /// </summary>
        public bool Used;     // Materialized, but not explicitly Required
        /// <summary>
        /// Maps each tag name to its value without the enclosing angle brackets, for example
        /// "cSize" to "12.000000". BasedOn is stored here too and is the link every inheritance
        /// method follows.
        /// </summary>
        public Dictionary<string, string> Features;

        /// <summary>
        /// Lists the features whose values may be held unescaped in memory and are escaped again
        /// only when EscapedDefinition is built. The set is static and shared by every instance, so
        /// changing it changes the escaped output of all styles.
        /// </summary>
        public static HashSet<string> UnescapedFeatures = new HashSet<string> { "pRunInGrepStyles", "bulTextAfter", "bulFont", "bulTypeFace", "pTabRuler" };

        /// <summary>
        /// Sets the kind from the prefix, splits off the name, parses the remaining tags into
        /// Features and turns a required marker into the Used flag. The unescape argument affects
        /// only feature values; the name is unescaped either way.
        /// </summary>
        private TaggedTextStyle(string definition, bool unescape)
        {
            IsParagraph = definition.StartsWith("<defineparastyle", StringComparison.OrdinalIgnoreCase);
            IsCharacter = definition.StartsWith("<definecharstyle", StringComparison.OrdinalIgnoreCase);
            IsCondition = definition.StartsWith("<definecondition", StringComparison.OrdinalIgnoreCase);
            IsVariable = definition.StartsWith("<definevariable", StringComparison.OrdinalIgnoreCase);
            // The copy is passed by reference below so the name portion can be consumed from it.
            // That leaves the feature tags for GetFeatures, while the original string stays intact
            // for the Contains test.
            var definition1 = definition;
            string styleName;
            // When features are present the name ends at the first '=', as in
            // "<DefineParaStyle:Body=<cSize:12>>". A bare definition such as
            // "<DefineParaStyle:Body>" has no '=', so the name ends at '>'.
            if (definition.Contains("="))
                styleName = StringUtilities.TextToNextDelimiter(ref definition1, "=");
            else
                styleName = StringUtilities.TextToNextDelimiter(ref definition1, ">");
            // Everything after the first colon is the name, so "<DefineParaStyle:Body" gives
            // "Body". With no colon, IndexOf returns -1, the start index becomes 0 and the whole
            // text is kept.
            StyleName = TaggedTextUtilities.UnescapeTaggedTextStrings(styleName.Substring(styleName.IndexOf(":", StringComparison.Ordinal) + 1));
            Features = GetFeatures(definition1, unescape);
            // Required is a marker rather than a formatting feature. It is removed after setting
            // Used, which keeps it out of Definition output, out of HasFeature and out of
            // inherited feature sets.
            if (Features.ContainsKey("required"))
            {
                Used = true;
                Features.Remove("required");
            }
            else if (Features.ContainsKey("Required"))
            {
                Used = true;
                Features.Remove("Required");
            }
            else
            {
                // A style without the marker starts unused; MergeFeature can still set Used later.
                Used = false;
            }
        }

        /// <summary>
        /// Keeps feature values exactly as they appear in the tag text, escapes included, so
        /// Definition reproduces them unchanged.
        /// </summary>
        public static TaggedTextStyle Create(string definition)
        {
            return new TaggedTextStyle(definition, false);
        }

        /// <summary>
        /// Unescapes every feature value while parsing. When such a style must be written back as
        /// tag text, use EscapedDefinition so the values listed in UnescapedFeatures are escaped
        /// again.
        /// </summary>
        public static TaggedTextStyle CreateWithUnescapedFeatures(string definition)
        {
            return new TaggedTextStyle(definition, true);
        }

        /// <summary>
        /// Gives the opening tag keyword for output with fixed capitalisation, however the parsed
        /// definition was cased. A style with no kind flag set falls through to DefineVariable.
        /// </summary>
        public string StyleDefiner
        {
            get
            {
                return IsParagraph ? "DefineParaStyle" : (IsCharacter ? "DefineCharStyle" : (IsCondition ? "DefineCondition" : "DefineVariable"));
            }
        }

        /// <summary>
        /// Writes every feature value as stored, so a style built with CreateWithUnescapedFeatures
        /// yields unescaped values here.
        /// </summary>
        public string Definition
        {
            get
            {
                return MakeDefinition(false);
            }
        }

        /// <summary>
        /// Re-escapes only the values named in UnescapedFeatures; all other values are written as
        /// stored.
        /// </summary>
        public string EscapedDefinition
        {
            get
            {
                return MakeDefinition(true);
            }
        }

        /// <summary>
        /// Builds one definition line with BasedOn first and then the rest. Example: name Body with
        /// BasedOn=Base and cSize=12.000000 gives
        /// "&lt;DefineParaStyle:Body=&lt;BasedOn:Base&gt;&lt;cSize:12.000000&gt;&gt;" followed by
        /// CR LF. With no features it gives "&lt;DefineParaStyle:Body&gt;" and CR LF.
        /// </summary>
        string MakeDefinition(bool escaped)
        {
            string definition = "";
            string value;
            // BasedOn is emitted ahead of everything else and excluded from both joins below, so
            // it appears exactly once.
            if (Features.TryGetValue("BasedOn", out value))
                definition = "<BasedOn:" + value + ">";

            if (escaped)
            {
                // In escaped mode, features outside UnescapedFeatures are written first in
                // dictionary order. The escaped ones are appended afterwards in the order the set
                // enumerates, so their position can differ from the unescaped form.
                definition += string.Join("", Features.Where(f => (!UnescapedFeatures.Contains(f.Key) && f.Key != "BasedOn")).Select(f => "<" + f.Key + ":" + f.Value + ">"));
                foreach (string featureToEscape in UnescapedFeatures)
                {
                    if (Features.TryGetValue(featureToEscape, out value))
                        definition += "<" + featureToEscape + ":" + TaggedTextUtilities.EscapeTaggedTextStrings(value) + ">";
                }
            }
            else
            {
                // In unescaped mode every feature except BasedOn is written in dictionary order,
                // with values exactly as stored.
                definition += string.Join("", Features.Where(f => f.Key != "BasedOn").Select(f => "<" + f.Key + ":" + f.Value + ">"));
            }

            // The name is written as held in StyleName, without any escaping step.
            string res = "<" + StyleDefiner + ":" + StyleName;
            // The '=' separator is written only when at least one feature tag follows, matching
            // the bare form the constructor accepts.
            if (definition != "")
                res += "=" + definition;
            // Each definition ends with CR LF so several definitions can be concatenated into one
            // block.
            res += ">" + "\r\n";
            return res;
        }

        /// <summary>
        /// Extracts every "&lt;name:value&gt;" tag from the text into a new dictionary. Names are
        /// case-sensitive keys, and Dictionary.Add throws if the same tag name appears twice in one
        /// definition.
        /// </summary>
        static Dictionary<string, string> GetFeatures(string style, bool unescape)
        {
            var features = new Dictionary<string, string>();
            // The pattern matches '<', a name without colons, ':', then the shortest value whose
            // last character is not a backslash, followed by zero or more escaped backslash pairs
            // and '>'. A '>' preceded by an odd number of backslashes is therefore part of the
            // value, not the end of the tag.
            var featureRx = new Regex("<[^:]+:(.*?[^\\\\])??(\\\\\\\\)*>");
            foreach (Match featureMatch in featureRx.Matches(style))
            {
                // For "<cSize:12.000000>" the colon is at index 6. The name is the five characters
                // after '<', "cSize", and the value is "12.000000>" with its final '>' dropped.
                var feature = featureMatch.Value;
                var colonPos = feature.IndexOf(":", StringComparison.Ordinal);
                var name = feature.Substring(1, colonPos - 1);
                var value = feature.Substring(colonPos + 1);
                var lengthMinusCloseBracket = value.Length - 1;
                var rawValue = value.Substring(0, lengthMinusCloseBracket);
                var featVal = rawValue;
                // With unescape set, every value is unescaped here, not only the ones listed in
                // UnescapedFeatures.
                if (unescape)
                    featVal = TaggedTextUtilities.UnescapeTaggedTextStrings(rawValue);
                features.Add(name, featVal);
            }
            return features;
        }

        /// <summary>
        /// Returns the parent style name from the BasedOn feature, or null when the style names no
        /// parent. The name is not checked against any style collection here.
        /// </summary>
        public string BasedOnName
        {
            get
            {
                string val;

                if (Features.TryGetValue("BasedOn", out val))
                    return val;

                return null;
            }
        }

        /// <summary>
        /// Resolves BasedOnName in the supplied dictionary. A missing BasedOn feature and a name
        /// with no entry both give null, so callers treat an unknown parent like no parent.
        /// </summary>
        public TaggedTextStyle GetBasedOnStyle(Dictionary<string, TaggedTextStyle> allStyles)
        {
            var basedOnName = BasedOnName;
            if (basedOnName == null || !allStyles.ContainsKey(basedOnName))
                return null;
            return allStyles[basedOnName];
        }

        /// <summary>
        /// Follows BasedOn links recursively until a style has no resolvable parent or names
        /// itself, and returns that style. Example: Body based on Text based on Base, where Base
        /// has no BasedOn, returns Base. A style without a parent returns itself.
        /// </summary>
        public TaggedTextStyle GetRootStyle(Dictionary<string, TaggedTextStyle> allStyles)
        {
            var basedOnStyle = GetBasedOnStyle(allStyles);
            // The reference check covers a BasedOn that names the style itself; the null check
            // covers a missing or unknown parent.
            if (ReferenceEquals(basedOnStyle, this) || basedOnStyle == null)
                return this;
            return basedOnStyle.GetRootStyle(allStyles);
        }

        /// <summary>
        /// Returns the style's own value for the tag, else the nearest ancestor's, else "".
        /// Example: Body lacks cSize and is based on Base with cSize 12.000000, so the result is
        /// "12.000000".
        /// </summary>
        public string GetValueConsideringInheritance(string tagName, Dictionary<string, TaggedTextStyle> allStyles)
        {
            // A style with no Features dictionary yields "" without consulting any parent.
            if (Features == null)
                return "";
            // KeyboardShortcut is always reported as empty, even when the style or a parent stores
            // one.
            if (tagName == "KeyboardShortcut")
                return ""; // InDesign never has keyboard shortcuts
            string ret = String.Empty;
            string val;
            if (Features.TryGetValue(tagName, out val))
                ret = val;
            // An own value of "" counts as unset, so an empty tag does not block the parent's
            // value.
            if (ret == String.Empty)
            {
                // get the basedon style's value
                var basedOnStyle = GetBasedOnStyle(allStyles);

                // The reference check stops a style whose BasedOn names itself from recursing
                // forever.
                if (basedOnStyle != null && !ReferenceEquals(basedOnStyle, this))
                    ret = basedOnStyle.GetValueConsideringInheritance(tagName, allStyles);
            }
            return ret;
        }

        /// <summary>
        /// Works like GetValueConsideringInheritance but skips this style's own value and starts at
        /// the parent. It tells what the tag would be if this style did not set it, and returns ""
        /// when there is no resolvable parent.
        /// </summary>
        public string GetInheritedValue(string tagName, Dictionary<string, TaggedTextStyle> allStyles)
        {
            // get the basedon style's value
            var basedOnStyle = GetBasedOnStyle(allStyles);

            if (basedOnStyle != null && !ReferenceEquals(basedOnStyle, this))
                return basedOnStyle.GetValueConsideringInheritance(tagName, allStyles);
            return "";
        }

        /// <summary>
        /// Reads the Nextstyle tag from the rendered Definition rather than from Features,
        /// returning the text up to the next '&gt;'. For example "&lt;Nextstyle:Body&gt;" gives
        /// "Body", and a missing tag gives "". The tag name match is case-sensitive.
        /// </summary>
        internal string NextStyle()
        {

            var nextStyle = Regex.Match(Definition, @"(?<=<Nextstyle:)[^>]+");
            if (!nextStyle.Success)
                return "";
            return nextStyle.Value;
        }

        /// <summary>
        /// Checks only this style's own features by exact key; inherited features are not
        /// considered. BasedOn counts as a feature, while required markers never match because
        /// parsing removes them.
        /// </summary>
        public bool HasFeature(string property)
        {
            return Features.ContainsKey(property);
        }

        /// <summary>
        /// Applies one feature change in place. Any name containing "required" only sets Used, and
        /// the placeholders "*none*" and "*default*" delete the feature. Every other value
        /// overwrites or adds the entry, so a later merge of the same name wins.
        /// </summary>
        internal void MergeFeature(string featureName, string featureValue)
        {
            PALog.Progress("MergeFeature", "featureName", featureName);
            PALog.Progress("MergeFeature", "featureValue", featureValue);
            // ToLowerInvariant makes the name check case-insensitive, and the value passed with a
            // required name is ignored.
            if (featureName.ToLowerInvariant().Contains("required"))
            {
                Used = true;
                return;
            }
            // Deleting instead of storing the placeholder removes the feature from Definition
            // output, so inherited lookups see the parent's value.
            if (featureValue == "*none*" || featureValue == "*default*")
            {
                if (Features.ContainsKey(featureName))
                    Features.Remove(featureName);
                return;
            }
            // This unescaping is a bit strange.  The old code sometimes left features escaped in TaggedTextStyles and sometimes not.  I chose to always unescape the ones not in use
            // that style, but a case could be made that unescaping can happen consistently later.  However, lists in different tagged text features often need different escaping.
            if (featureName == "pTabRuler" && !Regex.Match(featureValue, "(?<!\\\\)" + ",").Success)
                    featureValue = TaggedTextUtilities.UnescapeTaggedTextStrings(featureValue);
            // The pattern above finds a comma with no backslash before it. A pTabRuler value whose
            // commas are all escaped, or which has no comma, is unescaped before storing; one with
            // a bare comma is stored as given.
            Features[featureName] = featureValue;
        }

        /// <summary>
        /// Sorts styles by name. Names starting with the lowercase prefix "default" come ahead of
        /// all others, and within each group names compare ordinally, so uppercase letters precede
        /// lowercase. Example: "Zeta" would ordinally precede "default", but here "default" comes
        /// first; "Alpha" precedes "Body", and both follow "defaultPara".
        /// </summary>
        internal static int InDesignStyleComparison(TaggedTextStyle s1, TaggedTextStyle s2)
        {
            if (s1.StyleName.StartsWith("default", StringComparison.Ordinal))
            {
                if (s2.StyleName.StartsWith("default", StringComparison.Ordinal))
                    return String.Compare(s1.StyleName, s2.StyleName, StringComparison.Ordinal);
                return -1;
            }
            else if (s2.StyleName.StartsWith("default", StringComparison.Ordinal))
            {
                return 1;
            }
            return String.Compare(s1.StyleName, s2.StyleName, StringComparison.Ordinal);
        }

        /// <summary>
        /// MemberwiseClone copies field references, so the copy shares the same Features
        /// dictionary. MergeFeature on either instance changes the features of both, while the
        /// flags, name and Used stay independent.
        /// </summary>
        public TaggedTextStyle ShallowCopy()
        {
            return (TaggedTextStyle)this.MemberwiseClone();
        }

        /// <summary>
        /// Produces text of the name, the Used flag and the unescaped definition, for example "Body
        /// True &lt;DefineParaStyle:Body&gt;" plus CR LF.
        /// </summary>
        public override string ToString()
        {
            return StyleName + (Used ? "  True " : "  False ") + Definition;
        }

        /// <summary>
        /// Finds the document paragraph style with this style's name and reads the tag's value from
        /// it. The lookup always goes through the paragraph style collection, whatever kind this
        /// style is.
        /// </summary>
        public string GetImplicitValue(string tagName, InDesign.Document idDoc)
        {
            var ps = idDoc.ParagraphStyles.IDItemOrNull(StyleName);
            var val = GetImplicitValue(tagName, ps);
            return val;
        }

        /// <summary>
        /// Converts one paragraph-style property into tagged-text form. Booleans become "1" or "0",
        /// measurements use six decimals with the invariant culture, and enumerations map to fixed
        /// words. Cases that end in break, including enum values that are logged as unmatched, fall
        /// through to the trace at the end and return "*default*", as do tags not listed at all.
        /// </summary>
        static string GetImplicitValue(string tagName, InDesign.ParagraphStyle ps)
        {
            InDesign.CharacterStyle cs;
            switch (tagName)
            {
                case "BasedOn": // Only directly asked for to determine the parent, which I hope always exists (possibly [No paragraph style]).
                    // The parent cannot be read from the paragraph style here, so the request is
                    // traced and the placeholder returned.
                    ErrorUtils.FirstTimeTraceFail("TaggedTextStyle line 229");
                    return "*default*";
                case "cBoutenFontVariant": // Was only used when cBouten was set to BoutenCustom, which is never true.
                    return "*default*";
                case "bnListType":
                    // The property and the case labels are both cast to int, so the comparison is
                    // on numeric enum values. Any other value is logged and falls through to
                    // "*default*"; the later enum switches follow the same pattern.
                    switch ((int)ps.BulletsAndNumberingListType)
                    {
                        case (int)InDesign.idListType.idBulletList:
                            return "Bullet";
                        case (int)InDesign.idListType.idNumberedList:
                            return "Numbered";
                        case (int)InDesign.idListType.idNoList:
                            return "None";
                        default:
                            ErrorUtils.LogParameters("ps.BulletsAndNumberingListType", ps.BulletsAndNumberingListType);
                            break;
                    }
                    break;
                case "bnBulletCharacter":
                    // The result joins the type word and the character value with a comma, for
                    // example "UnicodeOnly," followed by the value. An unknown type gives
                    // "*default*" without logging for numbered or no-list styles, and is logged
                    // for bullet lists.
                    switch ((int)ps.BulletChar.CharacterType)
                    {
                        case (int)InDesign.idBulletCharacterType.idGlyphWithFont:
                            return "GlyphWithFont," +     ps.BulletChar.CharacterValue;
                        case (int)InDesign.idBulletCharacterType.idUnicodeWithFont:
                            return "UnicodeWithFont," + ps.BulletChar.CharacterValue;
                        case (int)InDesign.idBulletCharacterType.idUnicodeOnly:
                            return "UnicodeOnly," + ps.BulletChar.CharacterValue;
                        default:
                            if (ps.BulletsAndNumberingListType == InDesign.idListType.idNoList || ps.BulletsAndNumberingListType == InDesign.idListType.idNumberedList)
                                return "*default*";
                            ErrorUtils.LogParameters("ps.BulletChar.CharacterType", ps.BulletChar.CharacterType);
                            break;
                    }
                    break;
                case "bnNumberingStyle":
                    return ps.NumberingFormat.ToString();
                case "bnNumberStartAt":
                    return ps.NumberingStartAt.ToString();
                case "bulAlignment":
                    switch ((int)ps.BulletsAlignment)
                    {
                        case (int)InDesign.idListAlignment.idLeftAlign:
                            return "Left";
                        case (int)InDesign.idListAlignment.idCenterAlign:
                            return "Center";
                        case (int)InDesign.idListAlignment.idRightAlign:
                            return "Right";
                        default:
                            ErrorUtils.LogParameters("ps.BulletsAlignment", ps.BulletsAlignment);
                            break;
                    }
                    break;
                case "bulFont":
                    // The bullet font is compared with the literal "text font family", which maps
                    // to "<TextFont>". For no-list and numbered styles any other font is
                    // "*default*", while bullet lists fall through to the trace and "*default*".
                    if (ps.BulletChar.BulletsFont.Equals("text font family"))
                        return "<TextFont>";
                    if (ps.BulletsAndNumberingListType == InDesign.idListType.idNoList || ps.BulletsAndNumberingListType == InDesign.idListType.idNumberedList)
                        return "*default*";
                    break;
                case "bulTextAfter":
                    return ps.BulletsTextAfter;
                case "bulTypeFace":
                    // An automatic bullet font style maps to "<TextStyle>". Other values are
                    // "*default*" for no-list and numbered styles and fall through to the end for
                    // bullet lists.
                    if (ps.BulletChar.BulletsFontStyle.Equals((int)InDesign.idAutoEnum.idAutoValue))
                        return "<TextStyle>";
                    if (ps.BulletsAndNumberingListType == InDesign.idListType.idNoList || ps.BulletsAndNumberingListType == InDesign.idListType.idNumberedList)
                        return "*default*";
                    break;
                case "cAutoPairKern": // A font feature that seems to always be True and would only be surfaced if the font's metadata were changed which is unlikely.
                    // The kerning method is returned in its own string form, without mapping.
                    return ps.KerningMethod;
                case "cBaselineShift":
                    // "F6" with the invariant culture turns 2.5 into "2.500000", with a period
                    // whatever the machine's locale.
                    return ps.IDBaselineShift().ToString("F6", CultureInfo.InvariantCulture);
                case "cCase":
                    switch ((int)ps.Capitalization)
                    {
                        case (int)InDesign.idCapitalization.idAllCaps:
                            return "All Caps";
                        case (int)InDesign.idCapitalization.idCapToSmallCap:
                            return "Caps To Small Caps";
                        case (int)InDesign.idCapitalization.idNormal:
                            return "Normal";
                        case (int)InDesign.idCapitalization.idSmallCaps:
                            return "Small Caps";
                        default:
                            ErrorUtils.LogParameters("ps.Capitalization", ps.Capitalization);
                            break;
                    }
                    break;
                case "cColor":
                    return ps.IDFillColorName();
                case "cColorTint":
                    // A negative tint gives "*default*"; otherwise a tint of 50 becomes
                    // "50.000000".
                    if (ps.FillTint < 0)
                        return "*default*";
                    return ps.FillTint.ToString("F6", CultureInfo.InvariantCulture);
                case "cDiacVPos":
                    return ps.YOffsetDiacritic.ToString("F6", CultureInfo.InvariantCulture);
                case "cDirOverride":
                    switch ((int)ps.CharacterDirection)
                    {
                        case (int)InDesign.idCharacterDirectionOptions.idDefaultDirection:
                            return "CDefault";
                        case (int)InDesign.idCharacterDirectionOptions.idLeftToRightDirection:
                            return "CLTR";
                        case (int)InDesign.idCharacterDirectionOptions.idRightToLeftDirection:
                            return "CRTL";
                        default:
                            ErrorUtils.LogParameters("ps.CharacterDirection", ps.CharacterDirection);
                            break;
                    }
                    break;
                case "cFont": // Because they may resolve to different fonts and they don't resolve properly when we export, etc.
                    // Only the family is reported; the style within the family is answered
                    // separately by cTypeface.
                    return ps.IDAppliedFont().FontFamily;
                case "cFigureStyle":
                    switch ((int)ps.OTFFigureStyle)
                    {
                        case (int)InDesign.idOTFFigureStyle.idTabularLining:
                            return "Tabular Lining";
                        case (int)InDesign.idOTFFigureStyle.idProportionalOldstyle:
                            return "Proportional Oldstyle";
                        case (int)InDesign.idOTFFigureStyle.idProportionalLining:
                            return "Proportional Lining";
                        case (int)InDesign.idOTFFigureStyle.idTabularOldstyle:
                            return "Tabular Oldstyle";
                        case (int)InDesign.idOTFFigureStyle.idDefaultValue:
                            // The default figure style maps to the phrase "Default Figure Style"
                            // rather than a single word.
                            return "Default Figure Style";
                        default:
                            ErrorUtils.LogParameters("ps.OTFFigureStyle", ps.OTFFigureStyle);
                            break;
                    }
                    break;
                case "cHindiDigits":
                    switch ((int)ps.DigitsType)
                    {
                        case (int)InDesign.idDigitsTypeOptions.idDefaultDigits:
                            return "Default";
                        case (int)InDesign.idDigitsTypeOptions.idArabicDigits:
                            return "Arabic";
                        case (int)InDesign.idDigitsTypeOptions.idHindiDigits:
                            return "Hindi";
                        case (int)InDesign.idDigitsTypeOptions.idFarsiDigits:
                            return "Farsi";
                        default:
                            ErrorUtils.LogParameters("ps.DigitsType", ps.DigitsType);
                            break;
                    }
                    break;
                case "cHorizontalScale":
                    // Scale properties are percentages divided by 100, so 100 becomes "1.000000"
                    // and 85 becomes "0.850000". The same conversion is used for vertical scale,
                    // glyph scaling and word spacing.
                    return ((double)ps.HorizontalScale / 100).ToString("F6", CultureInfo.InvariantCulture);
                case "cKashida": // A font feature that is presumably always the same in a given font
                    // Any kashida setting other than the default one is reported as "Off".
                    if ((int)ps.Kashidas != (int)InDesign.idKashidasOptions.idDefaultKashidas)
                        return "Off";
                    return "Default";
                case "cKerning":
                    // cKerning does not read the style and always answers "0".
                    return "0";
                case "cLanguage":
                    var lang = ps.IDAppliedLanguage().Name;
                    return lang;
                case "cLeading":
                    return ps.IDAutoLeading().ToString("F6", CultureInfo.InvariantCulture);
                case "cLigatures":
                    if (ps.Ligatures)
                        return "1";
                    return "0";
                case "cMojikumi":
                    // Outside the CJK region this tag is "*default*". Inside it, each named
                    // default table maps to its own enum name and the normal table maps to "0".
                    if (PAGlobal.IDVersion.IDRegion != IDRegions.CJK)
                        return "*default*";
                    switch ((InDesign.idMojikumiTableDefaults)ps.Mojikumi)
                    {
                        case InDesign.idMojikumiTableDefaults.kMojikumiDefaultName1:
                            return "kMojikumiDefaultName1";
                        case InDesign.idMojikumiTableDefaults.kMojikumiDefaultName2:
                            return "kMojikumiDefaultName2";
                        case InDesign.idMojikumiTableDefaults.kMojikumiDefaultName3:
                            return "kMojikumiDefaultName3";
                        case InDesign.idMojikumiTableDefaults.kMojikumiDefaultName4:
                            return "kMojikumiDefaultName4";
                        case InDesign.idMojikumiTableDefaults.kMojikumiDefaultName5:
                            return "kMojikumiDefaultName5";
                        case InDesign.idMojikumiTableDefaults.kMojikumiDefaultName6:
                            return "kMojikumiDefaultName6";
                        case InDesign.idMojikumiTableDefaults.kMojikumiDefaultName7:
                            return "kMojikumiDefaultName7";
                        case InDesign.idMojikumiTableDefaults.kMojikumiDefaultName8:
                            return "kMojikumiDefaultName8";
                        case InDesign.idMojikumiTableDefaults.kMojikumiDefaultName9:
                            return "kMojikumiDefaultName9";
                        case InDesign.idMojikumiTableDefaults.kMojikumiDefaultName10:
                            return "kMojikumiDefaultName10";
                        case InDesign.idMojikumiTableDefaults.kMojikumiDefaultName11:
                            return "kMojikumiDefaultName11";
                        case InDesign.idMojikumiTableDefaults.kMojikumiDefaultName12:
                            return "kMojikumiDefaultName12";
                        case InDesign.idMojikumiTableDefaults.kMojikumiDefaultName13:
                            return "kMojikumiDefaultName13";
                        case InDesign.idMojikumiTableDefaults.kMojikumiDefaultName14:
                            return "kMojikumiDefaultName14";
                        case InDesign.idMojikumiTableDefaults.kMojikumiDefaultName15:
                            return "kMojikumiDefaultName15";
                        case InDesign.idMojikumiTableDefaults.kMojikumiDefaultName16:
                            return "kMojikumiDefaultName16";
                        case InDesign.idMojikumiTableDefaults.kNormalMojikumiTable:
                            return "0";
                        default:
                            ErrorUtils.LogParameters("ps.Mojikumi", ps.Mojikumi);
                            break;
                    }
                    break;
                case "cMojiRuby": // This is only used when mojikumi value is set to kCustomMojikumiTable which is never true and if it was we wouldn't know what the tag value is.
                    return "*default*";
                case "cNoBreak":
                    if (ps.NoBreak)
                        return "1";
                    return "0";
                case "cOTFContAlt":
                    if (ps.OTFContextualAlternate)
                        return "1";
                    return "0";
                case "cOTFDiscLig":
                    if (ps.OTFDiscretionaryLigature)
                        return "1";
                    return "0";
                case "cOTFFractions":
                    if (ps.OTFFraction)
                        return "1";
                    return "0";
                case "cOTFOrdinal":
                    if (ps.OTFOrdinal)
                        return "1";
                    return "0";
                case "cOTFSlashZero":
                    if (ps.OTFSlashedZero)
                        return "1";
                    return "0";
                case "cOTFStylisticSets":
                    return ps.OTFStylisticSets.ToString();
                case "cOTFSwaAlt":
                    if (ps.OTFSwash)
                        return "1";
                    return "0";
                case "cOTFTitlAlt":
                    if (ps.OTFTitling)
                        return "1";
                    return "0";
                case "cPosition": // Maybe only present as an overriden character style.
                    switch ((int)ps.Position)
                    {
                        case (int)InDesign.idPosition.idNormal:
                            return "Normal";
                        case (int)InDesign.idPosition.idSuperscript:
                            return "Superscript";
                        case (int)InDesign.idPosition.idSubscript:
                            return "Subscript";
                        case (int)InDesign.idPosition.idOTSuperscript:
                            // OpenType superscript and subscript are reported as Superior and
                            // Inferior, kept distinct from the plain Superscript and Subscript
                            // positions.
                            return "Superior";
                        case (int)InDesign.idPosition.idOTSubscript:
                            return "Inferior";
                        case (int)InDesign.idPosition.idOTNumerator:
                            return "Numerator";
                        case (int)InDesign.idPosition.idOTDenominator:
                            return "Denominator";
                        default:
                            ErrorUtils.LogParameters("ps.Position", ps.Position);
                            break;
                    }
                    break;
                case "cRubyAdjustParent":
                    switch ((int)ps.RubyParentSpacing)
                    {
                        case (int)InDesign.idRubyParentSpacing.idRubyParentNoAdjustment:
                            return "None";
                        case (int)InDesign.idRubyParentSpacing.idRubyParentBothSides:
                            return "BothSide";
                        case (int)InDesign.idRubyParentSpacing.idRubyParent121Aki:
                            // The 1-2-1 aki spacing is reported as "Mojikumi", and both-sides
                            // spacing as "BothSide".
                            return "Mojikumi";
                        case (int)InDesign.idRubyParentSpacing.idRubyParentEqualAki:
                            return "Equal";
                        case (int)InDesign.idRubyParentSpacing.idRubyParentFullJustify:
                            return "Justify";
                        default:
                            ErrorUtils.LogParameters("ps.RubyParentSpacing", ps.RubyParentSpacing);
                            break;
                    }
                    break;
                case "cRubyAlignment": // Maybe only present as an overriden character style.
                    switch ((int)ps.RubyAlignment)
                    {
                        case (int)InDesign.idRubyAlignments.idRubyLeft:
                            return "AlignLeft";
                        case (int)InDesign.idRubyAlignments.idRubyCenter:
                            return "AlignCenter";
                        case (int)InDesign.idRubyAlignments.idRubyRight:
                            return "AlignRight";
                        case (int)InDesign.idRubyAlignments.idRubyFullJustify:
                            return "AlignJustify";
                        case (int)InDesign.idRubyAlignments.idRubyJIS:
                            return "AlignJISRule";
                        case (int)InDesign.idRubyAlignments.idRubyEqualAki:
                            return "AlignEqualSpace";
                        case (int)InDesign.idRubyAlignments.idRuby1Aki:
                            return "AlignEdgeOneRuby";
                        default:
                            ErrorUtils.LogParameters("ps.RubyAlignment", ps.RubyAlignment);
                            break;
                    }
                    break;
                case "cRubyFontStyle":
                    // An unset ruby font style reports "*default*"; otherwise the value's own
                    // string form is used.
                    if (ps.RubyFontStyle.IsIDNothing())
                        return "*default*";
                    return ps.RubyFontStyle.ToString();
                case "cRubyOverhang":
                    switch ((int)ps.RubyParentOverhangAmount)
                    {
                        case (int)InDesign.idRubyOverhang.idRubyOverhangOneRuby:
                            return "OneRuby";
                        case (int)InDesign.idRubyOverhang.idRubyOverhangHalfRuby:
                            return "HalfRuby";
                        case (int)InDesign.idRubyOverhang.idRubyOverhangHalfChar:
                            return "HalfChar";
                        case (int)InDesign.idRubyOverhang.idRubyOverhangOneChar:
                            return "OneChar";
                        case (int)InDesign.idRubyOverhang.idRubyOverhangNoLimit:
                            return "NoLimit";
                        case (int)InDesign.idRubyOverhang.idNone:
                            return "None";
                        default:
                            ErrorUtils.LogParameters("ps.RubyParentOverhangAmount", ps.RubyParentOverhangAmount);
                            break;
                    }
                    break;
                case "cSize":
                    return ps.IDPointSize().ToString("F6", CultureInfo.InvariantCulture);
                case "cSkew":
                    return ps.Skew.ToString("F6", CultureInfo.InvariantCulture);
                case "cStrikethru":
                    if (ps.StrikeThru)
                        return "1";
                    return "0";
                case "cStrokeColor":
                    return ps.IDStrokeColorName();
                case "cStrokeWeight":
                    return ((double)ps.StrokeWeight).ToString("F6", CultureInfo.InvariantCulture);
                case "cTracking":
                    return ps.Tracking.ToString("F6", CultureInfo.InvariantCulture);
                case "cTsumeTable":
                    // The tsume table is not read from the style; this tag always answers with the
                    // same default table name.
                    return "kDefaultTsumeName";
                case "cTypeface":
                    return ps.FontStyle;
                case "cUnderline":
                    if (ps.Underline)
                        return "1";
                    return "0";
                case "cVerticalScale":
                    return ((double)ps.VerticalScale / 100).ToString("F6", CultureInfo.InvariantCulture);
                // This matches GetValueConsideringInheritance, which also reports keyboard
                // shortcuts as empty.
                case "KeyboardShortcut":
                    return "";
                case "Nextstyle":
                    // Nextstyle is not read from the document here; NextStyle takes it from the
                    // parsed definition instead.
                    return "*default*";
                case "numAlignment":
                    switch ((int)ps.NumberingAlignment)
                    {
                        case (int)InDesign.idListAlignment.idLeftAlign:
                            return "Left";
                        case (int)InDesign.idListAlignment.idCenterAlign:
                            return "Center";
                        case (int)InDesign.idListAlignment.idRightAlign:
                            return "Right";
                        default:
                            ErrorUtils.LogParameters("ps.NumberingAlignment", ps.NumberingAlignment);
                            break;
                    }
                    break;
                case "numCFPrevious": // ComposeFence was not currently enabled so this is probably always False
                    if (ps.NumberingContinue)
                        return "1";
                    return "0";
                case "numCharStyle":
                    // A missing numbering character style, or the one at index 1 of the
                    // collection, reports "*default*"; any other returns that style's name.
                    cs = ps.IDNumCharStyle();
                    if (cs == null || cs.Index == 1)
                        return "*default*";
                    return cs.Name;
                case "numNumber":
                    return ps.NumberingExpression;
                case "pAbsorbIdeoSpace": // This is only used by CJK scripts which we have not encountered
                    if (ps.TreatIdeographicSpaceAsSpace)
                        return "1";
                    return "0";
                case "pBalanceLines":
                    // Balance modes map to the digits "0" through "3" in the order: no balancing,
                    // vee shape, fully balanced, pyramid shape.
                    switch ((int)ps.BalanceRaggedLines)
                    {
                        case (int)InDesign.idBalanceLinesStyle.idNoBalancing:
                            return "0";
                        case (int)InDesign.idBalanceLinesStyle.idVeeShape:
                            return "1";
                        case (int)InDesign.idBalanceLinesStyle.idFullyBalanced:
                            return "2";
                        case (int)InDesign.idBalanceLinesStyle.idPyramidShape:
                            return "3";
                        default:
                            ErrorUtils.LogParameters("ps.BalanceRaggedLines", ps.BalanceRaggedLines);
                            break;
                    }
                    break;
                case "pBorderBottomOrigin": // because it is number that tagged text can't yet parse
                    switch ((int)ps.ParagraphBorderBottomOrigin)
                    {
                        case (int)InDesign.idParagraphBorderBottomOriginEnum.idBaselineBottomOrigin:
                            return "Baseline";
                        case (int)InDesign.idParagraphBorderBottomOriginEnum.idDescentBottomOrigin:
                            return "Descent";
                        default:
                            ErrorUtils.LogParameters("ps.ParagraphBorderBottomOrigin", ps.ParagraphBorderBottomOrigin);
                            break;
                    }
                    break;
                case "pBorderBottomWeight":
                    return ps.IDParagraphBorderBottomLineWeight().ToString("F6", CultureInfo.InvariantCulture);
                case "pBorderColor":
                    return ps.IDParagraphBorderColorName();
                case "pBorderCornerBLRadius":
                    return ps.IDParagraphBorderBottomLeftCornerRadius().ToString("F6", CultureInfo.InvariantCulture);
                case "pBorderCornerBRRadius":
                    return ps.IDParagraphBorderBottomRightCornerRadius().ToString("F6", CultureInfo.InvariantCulture);
                case "pBorderCornerTLRadius":
                    return ps.IDParagraphBorderTopLeftCornerRadius().ToString("F6", CultureInfo.InvariantCulture);
                case "pBorderCornerTRRadius":
                    return ps.IDParagraphBorderTopRightCornerRadius().ToString("F6", CultureInfo.InvariantCulture);
                case "pBorderDisplayOnFlow":
                    if (ps.ParagraphBorderDisplayIfSplits)
                        return "1";
                    return "0";
                case "pBorderGapColor":
                    return ps.IDParagraphBorderGapColorName();
                case "pBorderLeftWeight":
                    return ps.IDParagraphBorderLeftLineWeight().ToString("F6", CultureInfo.InvariantCulture);
                case "pBorderOffsetBottom":
                    return ps.IDParagraphBorderBottomOffset().ToString("F6", CultureInfo.InvariantCulture);
                case "pBorderOffsetLeft":
                    return ps.IDParagraphBorderLeftOffset().ToString("F6", CultureInfo.InvariantCulture);
                case "pBorderOffsetTop":
                    return ps.IDParagraphBorderTopOffset().ToString("F6", CultureInfo.InvariantCulture);
                case "pBorderOffsetRight":
                    return ps.IDParagraphBorderRightOffset().ToString("F6", CultureInfo.InvariantCulture);
                case "pBorderOn":
                    if (ps.ParagraphBorderOn)
                        return "1";
                    return "0";
                case "pBorderRightWeight":
                    return ps.IDParagraphBorderRightLineWeight().ToString("F6", CultureInfo.InvariantCulture);
                case "pBorderShadingBottomOrigin":
                    switch ((int)ps.ParagraphShadingBottomOrigin)
                    {
                        case (int)InDesign.idParagraphShadingBottomOriginEnum.idBaselineBottomOrigin:
                            return "Baseline";
                        case (int)InDesign.idParagraphShadingBottomOriginEnum.idDescentBottomOrigin:
                            return "Descent";
                        case (int)InDesign.idParagraphShadingBottomOriginEnum.idEmboxCenterBottomOrigin:
                            // Shading bottom origins add two em-box options missing from border
                            // bottom origins, spelled "em-box" and "em-box center" with hyphen and
                            // space.
                            return "em-box center";
                        case (int)InDesign.idParagraphShadingBottomOriginEnum.idEmboxBottomOrigin:
                            return "em-box";
                        default:
                            ErrorUtils.LogParameters("ps.ParagraphShadingBottomOrigin", ps.ParagraphShadingBottomOrigin);
                            break;
                    }
                    break;
                case "pBorderShadingClipToFrame":
                    if (ps.ParagraphShadingClipToFrame)
                        return "1";
                    return "0";
                case "pBorderShadingOffsetBottom":
                    return ps.IDParagraphShadingBottomOffset().ToString("F6", CultureInfo.InvariantCulture);
                case "pBorderShadingOffsetLeft":
                    return ps.IDParagraphShadingLeftOffset().ToString("F6", CultureInfo.InvariantCulture);
                case "pBorderShadingOffsetRight":
                    return ps.IDParagraphShadingRightOffset().ToString("F6", CultureInfo.InvariantCulture);
                case "pBorderShadingOffsetTop":
                    return ps.IDParagraphShadingTopOffset().ToString("F6", CultureInfo.InvariantCulture);
                case "pBorderShadingTopOrigin":
                    switch ((int)ps.ParagraphShadingTopOrigin)
                    {
                        case (int)InDesign.idParagraphShadingTopOriginEnum.idAscentTopOrigin:
                            return "Ascent";
                        case (int)InDesign.idParagraphShadingTopOriginEnum.idBaselineTopOrigin:
                            return "Baseline";
                        case (int)InDesign.idParagraphShadingTopOriginEnum.idLeadingTopOrigin:
                            return "Leading";
                        case (int)InDesign.idParagraphShadingTopOriginEnum.idEmboxCenterTopOrigin:
                            return "em-box center";
                        case (int)InDesign.idParagraphShadingTopOriginEnum.idEmboxTopOrigin:
                            return "em-box";
                        default:
                            ErrorUtils.LogParameters("ps.ParagraphShadingTopOrigin", ps.ParagraphShadingTopOrigin);
                            break;
                    }
                    break;
                case "pBorderShadingWidth": // because it is number that tagged text can't yet parse
                    switch ((int)ps.ParagraphShadingWidth)
                    {
                        case (int)InDesign.idParagraphShadingWidthEnum.idColumnWidth:
                            return "Column";
                        case (int)InDesign.idParagraphShadingWidthEnum.idTextWidth:
                            return "Text";
                        default:
                            ErrorUtils.LogParameters("ps.ParagraphShadingWidth", ps.ParagraphShadingWidth);
                            break;
                    }
                    break;
                case "pBorderTopOrigin":
                    switch ((int)ps.ParagraphBorderTopOrigin)
                    {
                        case (int)InDesign.idParagraphBorderTopOriginEnum.idAscentTopOrigin:
                            return "Ascent";
                        case (int)InDesign.idParagraphBorderTopOriginEnum.idBaselineTopOrigin:
                            return "Baseline";
                        case (int)InDesign.idParagraphBorderTopOriginEnum.idLeadingTopOrigin:
                            return "Leading";
                        default:
                            ErrorUtils.LogParameters("ps.ParagraphBorderTopOrigin", ps.ParagraphBorderTopOrigin);
                            break;
                    }
                    break;
                case "pBorderTopWeight":
                    return ps.IDParagraphBorderTopLineWeight().ToString("F6", CultureInfo.InvariantCulture);
                case "pBorderWidth": // because it is number that tagged text can't yet parse
                    switch ((int)ps.ParagraphBorderWidth)
                    {
                        case (int)InDesign.idParagraphBorderEnum.idColumnWidth:
                            return "Column";
                        case (int)InDesign.idParagraphBorderEnum.idTextWidth:
                            return "Text";
                        default:
                            ErrorUtils.LogParameters("ps.ParagraphBorderWidth", ps.ParagraphBorderWidth);
                            break;
                    }
                    break;
                case "pBreakBefore": // because it is number that tagged text can't yet parse
                    // idAnywhere maps to "None" and the next-frame position to "Box". The
                    // remaining positions map to Column, Page, OddPage and EvenPage.
                    switch ((int)ps.StartParagraph)
                    {
                        case (int)InDesign.idStartParagraph.idAnywhere:
                            return "None";
                        case (int)InDesign.idStartParagraph.idNextColumn:
                            return "Column";
                        case (int)InDesign.idStartParagraph.idNextFrame:
                            return "Box";
                        case (int)InDesign.idStartParagraph.idNextPage:
                            return "Page";
                        case (int)InDesign.idStartParagraph.idNextOddPage:
                            return "OddPage";
                        case (int)InDesign.idStartParagraph.idNextEvenPage:
                            return "EvenPage";
                        default:
                            ErrorUtils.LogParameters("ps.StartParagraph", ps.StartParagraph);
                            break;
                    }
                    break;
                case "pDesiredGlyphScale":
                    return ((double)ps.DesiredGlyphScaling / 100).ToString("F6", CultureInfo.InvariantCulture);
                case "pDesiredLetterspace":
                    return ps.DesiredLetterSpacing.ToString("F6", CultureInfo.InvariantCulture);
                case "pDesiredWordSpace":
                    return ((double)ps.DesiredWordSpacing / 100).ToString("F6", CultureInfo.InvariantCulture);
                case "pDropCapCharacters":
                    return ps.DropCapCharacters.ToString(); ;
                case "pDropCapDetail": // A collection of dropcaps options without corresponding tagged text.  No found value conflicts with the default so it can be omitted.
                    // DropcapDetail is switched on as a plain number. 0 and 1 both give "", 2
                    // gives "Descenders" and 3 gives "LeftGlyphEdge,Descenders"; any other value
                    // is logged and falls through.
                    switch (ps.DropcapDetail)
                    {
                        case 0:
                            return "";
                        case 1:
                            return "";
                        case 2:
                            return "Descenders";
                        case 3:
                            return "LeftGlyphEdge,Descenders";
                        default:
                            ErrorUtils.LogParameters("ps.DropcapDetail", ps.DropcapDetail);
                            break;
                    }
                    break;
                case "pDropCapLines":
                    return ps.DropCapLines.ToString();
                case "pFirstLineIndent":
                    return ps.IDFirstLineIndent().ToString("F6", CultureInfo.InvariantCulture);
                case "pGridAlign":  // This is only used by CJK scripts which we have not encountered
                    // Like cMojikumi this is "*default*" outside the CJK region. Inside it the
                    // alignment is only logged, and the tag falls through to "*default*".
                    if (PAGlobal.IDVersion.IDRegion != IDRegions.CJK)
                        return "*default*";
                    ErrorUtils.LogParameters("ps.GridAlignment", ps.GridAlignment);
                    break;
                case "pGridFirstLine": // A feature of grids without corresponding tagged text.
                    if (ps.GridAlignFirstLineOnly)
                        return "1";
                    return "0";
                case "pHyphenateCapitals":
                    if (ps.HyphenateCapitalizedWords)
                        return "1";
                    return "0";
                case "pHyphenateCrossFrame": // This is only used by multi-column formats and window breaks and shouldn't be in text.
                    if (ps.HyphenateAcrossColumns)
                        return "1";
                    return "0";
                case "pHyphenateLastWord":
                    if (ps.HyphenateLastWord)
                        return "1";
                    return "0";
                case "pHyphenation":
                    if (ps.Hyphenation)
                        return "1";
                    return "0";
                case "pHyphenationLadderLimit":
                    return ps.HyphenateLadderLimit.ToString();
                case "pHyphenationZone": // This is basically unused.
                    return ps.HyphenationZone.ToString();
                case "pHyphenationWeight":
                    return ps.HyphenWeight.ToString();
                case "pIgnoreEdgeAlign":
                    if (ps.IgnoreEdgeAlignment)
                        return "1";
                    return "0";
                case "pJustifMethod":
                    switch ((int)ps.ParagraphJustification)
                    {
                        case (int)InDesign.idParagraphJustificationOptions.idDefaultJustification:
                            return "Default";
                        case (int)InDesign.idParagraphJustificationOptions.idArabicJustification:
                            return "Arabic";
                        case (int)InDesign.idParagraphJustificationOptions.idNaskhJustification:
                            return "Naskh";
                        case (int)InDesign.idParagraphJustificationOptions.idNaskhKashidaJustification:
                            return "NaskhKashida";
                        case (int)InDesign.idParagraphJustificationOptions.idNaskhKashidaJustificationFrac:
                            return "NaskhKashidaFrac";
                        case (int)InDesign.idParagraphJustificationOptions.idNaskhTatweelJustification:
                            return "NaskhTatweel";
                        case (int)InDesign.idParagraphJustificationOptions.idNaskhTatweelJustificationFrac:
                            return "NaskhTatweelFrac";
                        default:
                            ErrorUtils.LogParameters("ps.ParagraphJustification", ps.ParagraphJustification);
                            break;
                    }
                    break;
                case "pKeepFirstNLines":
                    return ps.KeepFirstLines.ToString();
                case "pKeepLastNLines":
                    return ps.KeepLastLines.ToString();
                case "pKeepLines":
                    if (ps.KeepLinesTogether)
                        return "1";
                    return "0";
                case "pKeepParaTogether":
                    if (ps.KeepAllLinesTogether)
                        return "1";
                    return "0";
                case "pKeepWithNext":
                    return ps.KeepWithNext.ToString();
                case "pKeepWithPrev":
                    return ps.KeepWithPrevious.ToString();
                case "pKinsokuTable":
                    // Outside the CJK region this is "*default*". Inside it only the hard set
                    // maps, to "Hard"; other sets are logged and fall through.
                    if (PAGlobal.IDVersion.IDRegion != IDRegions.CJK)
                        return "*default*";
                    if ((InDesign.idKinsokuSet)ps.KinsokuSet == InDesign.idKinsokuSet.idHardKinsoku)
                        return "Hard";
                    ErrorUtils.LogParameters("ps.KinsokuSet", ps.KinsokuSet);
                    break;
                case "pLastRightIndent":
                    return ps.IDLastLineIndent().ToString("F6", CultureInfo.InvariantCulture);
                case "pLeftIndent":
                    return ps.IDLeftIndent().ToString("F6", CultureInfo.InvariantCulture);
                case "pMaxGlyphScale":
                    return ((double)ps.MaximumGlyphScaling / 100).ToString("F6", CultureInfo.InvariantCulture);
                case "pMaxLetterspace":
                    return ps.MaximumLetterSpacing.ToString("F6", CultureInfo.InvariantCulture);
                case "pMaxWordSpace":
                    return ((double)ps.MaximumWordSpacing / 100).ToString("F6", CultureInfo.InvariantCulture);
                case "pMergeConsecutiveBorders":
                    if (ps.MergeConsecutiveParaBorders)
                        return "1";
                    return "0";
                case "pMinCharAfterHyphen":
                    return ps.HyphenateAfterFirst.ToString();
                case "pMinCharBeforeHyphen":
                    return ps.HyphenateBeforeLast.ToString();
                case "pMinGlyphScale":
                    return ((double)ps.MinimumGlyphScaling / 100).ToString("F6", CultureInfo.InvariantCulture);
                case "pMinLetterspace":
                    return ps.MinimumLetterSpacing.ToString("F6", CultureInfo.InvariantCulture);
                case "pMinWordSpace":
                    return ((double)ps.MinimumWordSpacing / 100).ToString("F6", CultureInfo.InvariantCulture);
                case "pParaDir":
                    // Only right-to-left gives "PRTL"; every other direction value reports "PLTR".
                    if (ps.ParagraphDirection == InDesign.idParagraphDirectionOptions.idRightToLeftDirection)
                        return "PRTL";
                    return "PLTR";
                case "pRightIndent":
                    return ps.IDRightIndent().ToString("F6", CultureInfo.InvariantCulture);
                case "pRuleAboveColor":
                    return ps.IDRuleAboveColorName();
                case "pRuleAboveKeepInFrame":
                    if (ps.KeepRuleAboveInFrame)
                        return "1";
                    return "0";
                case "pRuleAboveLeftIndent":
                    return ps.IDRuleAboveLeftIndent().ToString("F6", CultureInfo.InvariantCulture); ;
                case "pRuleAboveOffset":
                    return ps.IDRuleAboveOffset().ToString("F6", CultureInfo.InvariantCulture);
                case "pRuleAboveOn":
                    if (ps.RuleAbove)
                        return "1";
                    return "0";
                case "pRuleAboveRightIndent":
                    return ps.IDRuleAboveRightIndent().ToString("F6", CultureInfo.InvariantCulture);
                case "pRuleAboveStroke":
                    return ps.IDRuleAboveLineWeight().ToString("F6", CultureInfo.InvariantCulture);
                case "pRuleAboveStrokeType":
                    // The rule type is cast to a stroke style object and that object's Name is
                    // reported; the rule below type is handled the same way.
                    return ((InDesign.StrokeStyle)ps.RuleAboveType).Name;
                case "pRuleAboveTint":
                    if (ps.RuleAboveTint < 0)
                        return "*default*";
                    return ps.RuleAboveTint.ToString("F6", CultureInfo.InvariantCulture);
                case "pRuleBelowColor":
                    return ps.IDRuleBelowColorName();
                // Rule below keepInFrame is the same as Rule above.
                case "pRuleBelowLeftIndent":
                    return ps.IDRuleBelowLeftIndent().ToString("F6", CultureInfo.InvariantCulture);
                case "pRuleBelowOffset":
                    return ps.IDRuleBelowOffset().ToString("F6", CultureInfo.InvariantCulture);
                case "pRuleBelowOn":
                    if (ps.RuleBelow)
                        return "1";
                    return "0";
                case "pRuleBelowRightIndent":
                    return ps.IDRuleBelowRightIndent().ToString("F6", CultureInfo.InvariantCulture);
                case "pRuleBelowStroke":
                    return ps.IDRuleBelowLineWeight().ToString("F6", CultureInfo.InvariantCulture);
                case "pRuleBelowStrokeType":
                    return ((InDesign.StrokeStyle)ps.RuleBelowType).Name;
                case "pRuleBelowTint":
                    if (ps.RuleBelowTint < 0)
                        return "*default*";
                    return ps.RuleBelowTint.ToString("F6", CultureInfo.InvariantCulture);
                case "pRunInGrepStyles":
                    // With no nested grep styles the answer is "none". Otherwise each entry adds
                    // its character style name, a comma, its expression and a semicolon, so two
                    // entries give "Emph,\d+;Bold,[A-Z];".
                    if (ps.NestedGrepStyles.Count == 0)
                        return "none";
                    ErrorUtils.FirstTimeTraceFail("Check untested Code.");
                    var grepStyles = "";
                    foreach (InDesign.NestedGrepStyle ngs in ps.NestedGrepStyles.IDToList())
                    {
                        grepStyles += ngs.IDAppliedCharacterStyle().Name + "," + ngs.GrepExpression + ";";
                    }
                    return grepStyles;
                case "pRunInStyles":
                    if (ps.NestedStyles.Count == 0)
                        return "*default*"; // Not "none" -- not sure why the difference.
                    // When nested styles are present, this case also ends in the trace at the
                    // bottom and returns "*default*".
                    break;
                case "pSameParaSpacing":
                    // When the spacing equals the constant 1768386162 the result is "-1.000000";
                    // any other value is formatted as a six-decimal number.
                    if (ps.SameParaStyleSpacing.Equals(1768386162))
                        return "-1.000000";
                    return ((double)ps.SameParaStyleSpacing).ToString("F6", CultureInfo.InvariantCulture);
                case "pSingleWordAlignment":
                    switch ((int)ps.SingleWordJustification)
                    {
                        case (int)InDesign.idSingleWordJustification.idLeftAlign:
                            return "Left";
                        case (int)InDesign.idSingleWordJustification.idCenterAlign:
                            return "Center";
                        case (int)InDesign.idSingleWordJustification.idRightAlign:
                            return "Right";
                        case (int)InDesign.idSingleWordJustification.idFullyJustified:
                            return "JustifyFull";
                        default:
                            ErrorUtils.LogParameters("ps.SingleWordJustification", ps.SingleWordJustification);
                            break;
                    }
                    break;
                case "pSpancolumnType": // This is basically unused
                    switch ((int)ps.SpanColumnType)
                    {
                        case (int)InDesign.idSpanColumnTypeOptions.idSingleColumn:
                            return "0";
                        case (int)InDesign.idSpanColumnTypeOptions.idSpanColumns:
                            return "1";
                        case (int)InDesign.idSpanColumnTypeOptions.idSplitColumns:
                            return "2";
                        default:
                            ErrorUtils.LogParameters("ps.SpanColumnType", ps.SpanColumnType);
                            break;
                    }
                    break;
                case "pShadeCornerBLRadius":
                    return ps.IDParagraphShadingBottomLeftCornerRadius().ToString("F6", CultureInfo.InvariantCulture);
                case "pShadeCornerBLType":
                    // CornerTypeValue logs and returns null for an unknown option, and the break
                    // then reaches the trace. An unknown corner is therefore reported twice and
                    // answered with "*default*"; the other three corners behave the same.
                    var option = CornerTypeValue(ps.ParagraphShadingBottomLeftCornerOption, "ps.ParagraphShadingBottomLeftCornerOption");
                    if (!String.IsNullOrEmpty(option))
                        return option;
                    break;
                case "pShadeCornerBRRadius":
                    return ps.IDParagraphShadingBottomRightCornerRadius().ToString("F6", CultureInfo.InvariantCulture);
                case "pShadeCornerBRType":
                    option = CornerTypeValue(ps.ParagraphShadingBottomRightCornerOption, "ps.ParagraphShadingBottomRightCornerOption");
                    if (!String.IsNullOrEmpty(option))
                        return option;
                    break;
                case "pShadeCornerTLRadius":
                    return ps.IDParagraphShadingTopLeftCornerRadius().ToString("F6", CultureInfo.InvariantCulture);
                case "pShadeCornerTLType":
                    option = CornerTypeValue(ps.ParagraphShadingTopLeftCornerOption, "ps.ParagraphShadingTopLeftCornerOption");
                    if (!String.IsNullOrEmpty(option))
                        return option;
                    break;
                case "pShadeCornerTRRadius":
                    return ps.IDParagraphShadingTopRightCornerRadius().ToString("F6", CultureInfo.InvariantCulture);
                case "pShadeCornerTRType":
                    option = CornerTypeValue(ps.ParagraphShadingTopRightCornerOption, "ps.ParagraphShadingTopRightCornerOption");
                    if (!String.IsNullOrEmpty(option))
                        return option;
                    break;
                case "pShadingColor":
                    return ps.IDParagraphShadingColorName();
                case "pShadingOn":
                    if (ps.ParagraphShadingOn)
                        return "1";
                    return "0";
                case "pShadingTint":
                    return ps.ParagraphShadingTint.ToString("F6", CultureInfo.InvariantCulture);
                case "pShortestWordHyphenated":
                    return ps.HyphenateWordsLongerThan.ToString();
                case "pSpaceAfter":
                    return ps.IDSpaceAfter().ToString("F6", CultureInfo.InvariantCulture);
                case "pSpaceBefore":
                    return ps.IDSpaceBefore().ToString("F6", CultureInfo.InvariantCulture);
                case "pTabRuler":
                    // No tab stops gives an empty string. A style with tab stops is logged and
                    // falls through to "*default*".
                    if (ps.TabStops.Count == 0)
                        return "";
                    ErrorUtils.LogParameters("ps.TabStops.Count", ps.TabStops.Count);
                    break;
                case "pTextAlignment":
                    switch ((int)ps.Justification)
                    {
                        case (int)InDesign.idJustification.idLeftAlign:
                            return "Left";
                        case (int)InDesign.idJustification.idRightAlign:
                            return "Right";
                        case (int)InDesign.idJustification.idCenterAlign:
                            return "Center";
                        case (int)InDesign.idJustification.idLeftJustified:
                            return "JustifyLeft";
                        case (int)InDesign.idJustification.idRightJustified:
                            return "JustifyRight";
                        case (int)InDesign.idJustification.idCenterJustified:
                            return "JustifyCenter";
                        case (int)InDesign.idJustification.idFullyJustified:
                            return "JustifyFull";
                        case (int)InDesign.idJustification.idToBindingSide:
                            // Binding-side alignments map to ToSpine and AwayFromSpine, while the
                            // justified variants get a Justify prefix, such as JustifyLeft.
                            return "ToSpine";
                        case (int)InDesign.idJustification.idAwayFromBindingSide:
                            return "AwayFromSpine";
                        default:
                            ErrorUtils.LogParameters("ps.Justification", ps.Justification);
                            break;
                    }
                    break;
                case "pTextComposer": // This is only used by CJK scripts which we have not encountered.
                    // The composer value is translated through the application's key-string lookup
                    // before it is returned.
                    var composer = PAGlobal.IDApp.IDFindKeyString(ps.Composer);
                    System.Diagnostics.Debug.Assert(false);
                    return composer;
                case "rUseOTProGlyph": // This is only used by CJK scripts which we have not encountered and is has not been added to tagged text to date. -- supposedly added in 2009
                    if (ps.RubyOpenTypePro)
                        return "1";
                    return "0";
            }
            // This is reached by unknown tag names and by every case that ends in break. The trace
            // names the tag and the style, so unmapped values can be found in the log.
            ErrorUtils.FirstTimeTraceFail("Couldn't find tag.");
            Trace.WriteLine("Missing tag (" + tagName + ") for style (" + ps.Name + ").");
            return "*default*";
        }

        /// <summary>
        /// Maps a corner option to its tag word. An unrecognized option is logged under fieldName
        /// and gives null, which the callers test with IsNullOrEmpty.
        /// </summary>
        private static string CornerTypeValue(InDesign.idCornerOptions option, string fieldName)
        {
            switch ((int)option)
            {
                case (int)InDesign.idCornerOptions.idInsetCorner:
                    return "InsetCorner";
                case (int)InDesign.idCornerOptions.idBevelCorner:
                    return "BevelCorner";
                case (int)InDesign.idCornerOptions.idFancyCorner:
                    return "FancyCorner";
                case (int)InDesign.idCornerOptions.idRoundedCorner:
                    return "RoundedCorner";
                case (int)InDesign.idCornerOptions.idInverseRoundedCorner:
                    return "InverseRoundedCorner";
                case (int)InDesign.idCornerOptions.idNone:
                    return "NoCorner";
            }
            ErrorUtils.LogParameters(fieldName, option);
            return null;
        }

        /// <summary>
        /// Returns a new dictionary holding the full feature set after inheritance. The parent's
        /// resolved features are taken first, then this style's own features overwrite them, with
        /// BasedOn left out at every level. Example: Base {cSize 12, cFont A} and Body {BasedOn
        /// Base, cSize 10} give {cSize 10, cFont A}.
        /// </summary>
        public Dictionary<string, string> GetInheritedFeatures(Dictionary<string, TaggedTextStyle> allStyles)
        {
            if (Features == null)
                return new Dictionary<string, string>();
            Dictionary<string, string> dict;
            var basedOnStyle = GetBasedOnStyle(allStyles);
            // A style naming itself as parent starts from an empty dictionary instead of
            // recursing.
            if (basedOnStyle != null && !ReferenceEquals(basedOnStyle, this))
                dict = basedOnStyle.GetInheritedFeatures(allStyles);
            else
                dict = (new Dictionary<string, string>());
            // Unlike GetValueConsideringInheritance, an own value of "" still replaces the
            // parent's here, because every own key is copied.
            foreach (var feature in Features)
            {
                if (feature.Key != "BasedOn")
                    dict[feature.Key] = feature.Value;
            }
            // Each call builds its own dictionary, so the caller may modify the result without
            // touching any style's Features.
            return dict;
        }
    }
}
