using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using PtxUtils;
using PublishingAssistant.Utilities;
using Path = System.IO.Path;

namespace PublishingAssistant
{
    /// <summary>
    /// Holds the second column's styles of a diglot layout; every key it keeps ends in "_Diglot",
    /// as MoveFromPrimary only brings such styles over.
    /// </summary>
    class SecondaryInDesignStylesheet : InDesignStylesheet
    {
        public SecondaryInDesignStylesheet(Dictionary<string, string> vrs, PrimaryInDesignStylesheet primary, string jobName)
            : base(vrs, primary.bookName, jobName)
        {
        }

        /// <summary>
        /// Move items out of the default style that are meant for specific things only.
        /// </summary>
        public void CleanUpStyles()
        {
            // There's no need to use this versions of the running header styles and the list them on the stylesheet.
            if (ParaStyles.ContainsKey("head RightPg_Diglot")) ParaStyles.Remove("head RightPg_Diglot");
            // Each header and footer variant is removed separately, so a missing one is skipped
            // rather than stopping the rest.
            if (ParaStyles.ContainsKey("head LeftPg_Diglot")) ParaStyles.Remove("head LeftPg_Diglot");
            if (ParaStyles.ContainsKey("foot RightPg_Diglot")) ParaStyles.Remove("foot RightPg_Diglot");
            if (ParaStyles.ContainsKey("foot LeftPg_Diglot")) ParaStyles.Remove("foot LeftPg_Diglot");
            // The Diglot notes column doesn't require or support a rule below the notes frame.
            if (ParaStyles.ContainsKey("note frame rule_Diglot"))
            {
                // Turning the rule below off keeps it out of the notes column, which
                // has no rule under its frame.
                ParaStyles["note frame rule_Diglot"].MergeFeature("pRuleBelowOn", "0");
                ParaStyles["note frame rule_Diglot"].MergeFeature("pRuleBelowLeftIndent", "0");
                ParaStyles["note frame rule_Diglot"].MergeFeature("pRuleBelowRightIndent", "0");
            }
            // Don't create the centered, column-long rule above introduction material.
            if (BreakingChanges.GetValue(vrs, BreakingChangesEnum.DiglotIntroRule) && ParaStyles.ContainsKey("intro rule_Diglot"))
            {
                // The indent on each side is a quarter of the column width, capped at 72 points,
                // so a 200-point column gets 50 on each side, leaving a rule of 100.
                var introRuleLengthString = Math.Min(72, TaggedTextUtilities.SecondaryColumnWidth(vrs)/4).ToString("F6", System.Globalization.CultureInfo.InvariantCulture);
                ParaStyles["intro rule_Diglot"].MergeFeature("pRuleAboveLeftIndent", introRuleLengthString);
                ParaStyles["intro rule_Diglot"].MergeFeature("pRuleAboveRightIndent", introRuleLengthString);
            }
            // Turn off grid alignment in the default style
            if (ParaStyles["default_Diglot"].HasFeature("pGridAlign")) ParaStyles["default_Diglot"].MergeFeature("pGridAlign", "None");

            // Escape individually escaped features.
            // I'm arbitrarily doing this in the SecondaryInDesignStylesheet class, 
            // but these changes could be done in a place that would affect both the primary and secondary columns, I think.
            foreach (KeyValuePair<string, TaggedTextStyle> paraStylePair in ParaStyles)
                foreach (string featureName in TaggedTextStyle.UnescapedFeatures)
                {
                    // Only features named in TaggedTextStyle.UnescapedFeatures are touched; a
                    // style lacking one keeps its value unchanged.
                    var featureValue = "";
                    if (paraStylePair.Value.Features.TryGetValue(featureName,out featureValue))
                    {
                        featureValue = TaggedTextUtilities.UnescapeTaggedTextStrings(featureValue);
                        // Run-in GREP styles name character styles, so each gets the "_Diglot"
                        // suffix to point at this column's copy; "none" is left as is.
                        if (featureName == "pRunInGrepStyles" && featureValue != "none")
                        {
                            var newStylesString = "";
                            foreach (var stylePair in TaggedTextUtilities.ParseRunInGrepStyles(featureValue))
                                newStylesString += $"{stylePair.Item1}_Diglot,{stylePair.Item2};";
                            featureValue = newStylesString;
                        }
                        paraStylePair.Value.MergeFeature(featureName, featureValue);
                    }
                }
        }

        /// <summary>
        /// Styles are moved, not copied: after this the primary sheet no longer holds any "_Diglot"
        /// style.
        /// </summary>
        public void MoveFromPrimary(PrimaryInDesignStylesheet inDesignStylesheet)
        {
            //
            // Move styles (paragraph and character) in the stylesheet to exacly where they should go...
            //
            void MoveStyles(Dictionary<string, TaggedTextStyle> primaryStyles, Dictionary<string, TaggedTextStyle> secondaryStyles)
            {
                // ToList takes a snapshot, since the dictionary is changed while the loop runs.
                foreach (var style in primaryStyles.ToList())
                {
                    if (style.Key.EndsWith("_Diglot", StringComparison.Ordinal))
                    {
                        // An existing style of the same name in this sheet is overwritten by the
                        // primary's.
                        secondaryStyles[style.Key] = style.Value;
                        primaryStyles.Remove(style.Key);
                    }
                }
            }
            MoveStyles(inDesignStylesheet.ParaStyles, ParaStyles);
            MoveStyles(inDesignStylesheet.CharStyles, CharStyles);
        }

        /// <summary>
        /// Every style here is flagged as used, whatever the secondary text contains.
        /// </summary>
        public void SetUsed()
        {
            // The USFM usage of these styles is only evident in the primary column style sheet, but they are used by both columns.
            foreach (var styleArray in ParaStyles) styleArray.Value.Used = true;
            foreach (var styleArray in CharStyles) styleArray.Value.Used = true;
            foreach (var styleArray in ConditionDefinitions) styleArray.Value.Used = true;
        }

        /// <summary>
        /// Shift all baselines by the given number of ems. 0.2 makes the baseline .2 em lower.
        /// </summary>
        public void ShiftBaselines(string baselineShiftString)
        {
            // Don't bother if they're not going to shift.
            if (0 == PublishingAssistant.Utilities.ParseUtilities.SafeParseDouble(baselineShiftString)) return;
            // Throws if "default_Diglot" or its cSize is missing; that size is the fallback for
            // character styles without one.
            var basicFontSize = Convert.ToDouble(ParaStyles["default_Diglot"].Features["cSize"]);
            // Expresses the shift in ems, so that multiplying it by each style's own size gives
            // points.
            var baselineShiftEm = UnitUtilities.ConvertStringValueToUnits(baselineShiftString, MeasuringUnits.MuEm, basicFontSize, MeasuringUnits.MuPoints, MeasuringUnits.MuPoints) / basicFontSize;
            // Character styles first:
            foreach (var style in CharStyles)
            {
                // Styles setting neither size nor shift are skipped, as they inherit an already
                // shifted value.
                if (!style.Value.HasFeature("cBaselineShift") && !style.Value.HasFeature("cSize")) continue;
                var fontSize = ParseUtilities.SafeParseDouble(style.Value.GetValueConsideringInheritance("cSize", CharStyles));
                // A character style with no resolvable size uses the default paragraph size.
                if (fontSize == 0) fontSize = basicFontSize;
                var origBaselineShift = ParseUtilities.SafeParseDouble(style.Value.GetValueConsideringInheritance("cBaselineShift", CharStyles));
                // Invariant culture keeps the decimal point a period, whatever the machine's
                // locale.
                style.Value.Features["cBaselineShift"] = (origBaselineShift + baselineShiftEm * fontSize).ToString("F6", System.Globalization.CultureInfo.InvariantCulture);
            }
            // Paragraph styles inherit from each other, so we need to accumulate the new values before showing them
            var newBaselineShifts = new Dictionary<string, string>();
            // Values are computed from the unchanged styles first; writing them at once would let
            // later styles read an already shifted parent and shift twice.
            foreach (var styleArray in ParaStyles)
            {
                if (!styleArray.Value.HasFeature("cBaselineShift") && !styleArray.Value.HasFeature("cSize")) continue;
                var origBaselineShift = ParseUtilities.SafeParseDouble(styleArray.Value.GetValueConsideringInheritance("cBaselineShift", ParaStyles));
                newBaselineShifts[styleArray.Key] = (origBaselineShift + baselineShiftEm * Convert.ToDouble(styleArray.Value.GetValueConsideringInheritance("cSize", ParaStyles))).ToString("F6", System.Globalization.CultureInfo.InvariantCulture);
            }
            // Applied only after every value is computed.
            foreach (var unusedVariable in newBaselineShifts) ParaStyles[unusedVariable.Key].Features["cBaselineShift"] = unusedVariable.Value;
        }
    }
}
