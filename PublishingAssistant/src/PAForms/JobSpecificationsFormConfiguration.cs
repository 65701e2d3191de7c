/*
 * Validates the values of a typesetting job specification and supplies per-spec metadata, help
 * text and a tab order for the job specifications form. A static constructor parses a
 * comma-separated resource into a name-to-entry table that the validators and lookups read. An
 * instance wraps the form's value dictionary, whose "pp" keys hold entered values and whose "ss"
 * and "mm" keys hold related forms, and resolves the primary and, for a diglot, the secondary
 * project once at construction. ValidateAllSpecs runs ValidateSpec on each "pp" key, which applies
 * a missing check, a per-type format check, a range check and then cross-field rules, returning at
 * the first failure.
 */
using NetLoc;
using Paratext.Data;
using PtxUtils;
using System;
using System.Collections.Generic;
using System.Linq;
using PublishingAssistant.Properties;
using static PublishingAssistant.Utilities.ParseUtilities;
using static PublishingAssistant.Utilities.StringUtilities;
using static PublishingAssistant.Utilities.IDUtilities;
using static PublishingAssistant.Utilities.ResourceUtilities;
using static PublishingAssistant.Utilities.UnitUtilities;

namespace PublishingAssistant.PAForms
{
    /// <summary>
    /// Just a bunch of methods and properties that used to feel overly messy inside PAFormJobSpecifications
    /// </summary>
    public class JobSpecificationsFormConfiguration
	{
        /// <summary>
        /// Filled once by the static constructor from the "ValidationSpecs" resource and shared by
        /// every instance. All lookups below index it directly, so a name missing from the resource
        /// throws KeyNotFoundException unless the caller checks ContainsKey first.
        /// </summary>
        private static readonly Dictionary<string, JobSpecsConfigurationEntry> configs = new Dictionary<string, JobSpecsConfigurationEntry>();
        /// <summary>
        /// Built on first access through HelpDictionary and then reused for the life of the
        /// process.
        /// </summary>
        private static Dictionary<string, string> helpDictionary;
        /// <summary>
        /// The form's spec values, keyed by name. The reference passed to the constructor is
        /// stored, not a copy, so values the caller changes later are seen by the next ValidateSpec
        /// or ValidateAllSpecs call. Besides the "pp" keys that ValidateAllSpecs iterates, the code
        /// reads "ss" and "mm" variants derived with ReplacePPPrefix, and a missing variant throws
        /// KeyNotFoundException wherever the indexer is used.
        /// </summary>
        private readonly Dictionary<string, string> vrs;
		/// <summary>
		/// Saved specs of the diglot's secondary job, set only by the constructor and otherwise
		/// null. ComplexValidations reads it for the ppIDVersionRegion and
		/// ppDiglotSecondaryProjectJob rules, in both cases after a null check, looking up
		/// ppJobType and ppChineseJapaneseLayout with the indexer.
		/// </summary>
		private readonly Dictionary<string, string> vrsSecondary;
		/// <summary>
		/// Primary Paratext project found from ppProjectGuid. The ppPageBinding rule is its only
		/// reader and reads Language.RightToLeft on it without a null check, so that rule needs the
		/// project to have been found.
		/// </summary>
		private readonly ScrText scrText;
		/// <summary>
		/// Secondary Paratext project for a diglot. It stays null when the constructor's diglot
		/// condition fails or FindById finds nothing; the three rules that read it
		/// (ppIDVersionRegion, ppDiglotSecondaryProject, ppPageBinding) test it for null first.
		/// </summary>
		private readonly ScrText scrTextSecondary;

        /// <summary>
        /// Runs once, before the first access to any member of the class, so configs is filled
        /// before any validator or lookup reads it. If anything inside throws, the runtime wraps it
        /// in a TypeInitializationException and every later use of the class in the process fails
        /// the same way.
        /// </summary>
        static JobSpecificationsFormConfiguration()
        {
            // Each line after the first (a header row) is one comma-separated entry. Lines are
            // split on CRLF only, and blank or whitespace-only lines are dropped. If two lines
            // share a name, the later one replaces the earlier.
            foreach (string line in GetStringResource("ValidationSpecs").Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries).Skip(1).Where(v => !string.IsNullOrWhiteSpace(v)))
            {
                // The line is split on every comma, with no quoting, and the resulting array is
                // handed to the entry's constructor, which maps the columns to Name, Type, bounds,
                // units and flags. A column value therefore cannot contain a comma of its own.
                JobSpecsConfigurationEntry entry = new JobSpecsConfigurationEntry(line.Split(','));
                // Keyed by the entry's own Name with the default ordinal, case-sensitive string
                // comparer, so lookups such as configs[specName] must use exactly the spelling
                // found in the resource.
                configs[entry.Name] = entry;
            }
        }

		/// <summary>
		/// The constructor expects vrs to hold at least ppProjectGuid, ppDiglot,
		/// ppDiglotSecondaryProjectGuid and ppDiglotSecondaryProjectJob. A missing key throws here.
		/// </summary>
		public JobSpecificationsFormConfiguration(Dictionary<string, string> vrs)
		{
			// Kept by reference so the form can change values and revalidate with the same object.
			// The project lookups below happen only here, so a later change to ppDiglot or to the
			// secondary GUID in this dictionary does not reload the secondary project or its saved
			// specs.
			this.vrs = vrs;

			// Resolved without any diglot condition and not null-checked here; the result is
			// consulted only by the ppPageBinding rule in ComplexValidations.
			scrText = ScrTextCollection.FindById(HexId.FromStr(vrs["ppProjectGuid"]));
			// The secondary project and its saved specs load only when diglot is "Yes" and both
			// the secondary GUID and job name are non-blank. Otherwise scrTextSecondary and
			// vrsSecondary stay null, and every later use of them is guarded by a null check.
			if (vrs["ppDiglot"] == "Yes" && !string.IsNullOrWhiteSpace(vrs["ppDiglotSecondaryProjectGuid"]) && !string.IsNullOrWhiteSpace(vrs["ppDiglotSecondaryProjectJob"]))
            {
				// FindById can return null when the project is not installed. ComplexValidations
				// reports that case for ppDiglotSecondaryProject instead of failing here.
				scrTextSecondary = ScrTextCollection.FindById(HexId.FromStr(vrs["ppDiglotSecondaryProjectGuid"]));
				// The job is named by ppDiglotSecondaryProjectJob and is opened on the secondary
				// project just looked up.
				JobSpecs jpvSecondary = new JobSpecs(vrs["ppDiglotSecondaryProjectJob"], scrTextSecondary);
				// The saved specs form a dictionary separate from vrs; nothing here merges them
				// into vrs, and the rules that need the secondary job's values read this
				// dictionary directly.
				vrsSecondary = jpvSecondary.GetSavedSpecs();
			}
		}

        /// <summary>
        /// Run ValidateSpec() against all specifications
        /// </summary>
        /// <returns>A collection of spec and <see cref="ValidateSpec(string)"/></returns>
        public Dictionary<string, string> ValidateAllSpecs()
        {
            // Maps each failing "pp" spec name to its message. A fresh dictionary is made per
            // call, so messages from an earlier run do not linger once a value has been corrected.
            Dictionary<string, string> errorDict = new Dictionary<string, string>();
            // Only keys that start with "pp" (ordinal, case-sensitive) are validated. The "ss" and
            // "mm" variants of the same spec are read indirectly through ReplacePPPrefix and are
            // never reported under their own names.
            foreach (string specName in vrs.Keys.Where(x => x.StartsWith("pp", StringComparison.Ordinal)))
            {
                // ValidateSpec runs the full chain for this name, and its cross-field rules read
                // other keys. A single bad value can therefore produce messages under several
                // names; for example an unusually small ppFontSize can make both ppFontSizeNotes
                // and ppSpacingInterline fail their comparisons with the body size.
                string specError = ValidateSpec(specName);
                // Null means the spec passed or was skipped: a breaking-change name, a name absent
                // from configs, or an Unvalidatable spec.
                if (specError != null)
                {
                    // The keys come from vrs.Keys, which are distinct, so the loop itself never
                    // overwrites an entry; only the ppIDVersion step afterwards can.
                    errorDict[specName] = specError;
                }
            }

            // The installed-version check is not tied to a single spec. Its message is stored
            // under ppIDVersion and replaces any message already produced for that key in the loop
            // above.
            string idVersionCheck = ValidateID();
            // Null means the requested version and region pair appears among the installed
            // versions. This check runs once per call, after the loop, whether or not any spec
            // failed.
            if (idVersionCheck != null)
            {
                errorDict["ppIDVersion"] = idVersionCheck;
            }

            // An empty dictionary means every spec passed.
            return errorDict;
        }

		/// <summary>
		/// Caches so we don't have to build each time
		/// </summary>
		public static Dictionary<string, string> HelpDictionary => helpDictionary ?? (helpDictionary = PopulateHelpDictionary());

        /// <summary>
        /// Validates a measurement regardless of spec type.
        /// This could be used for the pp specs that we store that are not a MeasurementSpecType 
        /// that are calculated from measurements.
        /// e.g. ppSpacingInterlineHeader
        /// </summary>
        /// <param name="specToValidate">e.g. "ppSpacingInterlineHeader"</param>
        /// <param name="value">"5mm" or "5" or "5."</param>
        public static bool QuickValidateMeasurement(string specToValidate, string value)
        {
            // Not sure this could ever happen
            if (!configs.ContainsKey(specToValidate))
            {
                // An unknown spec is logged and treated as valid rather than blocking the form.
                ErrorUtils.LogParameters(new object[] { "specToValidate", specToValidate, "value", value });
                // The parameters logged on the previous line give the context for this trace; the
                // trace text itself is fixed.
                ErrorUtils.FirstTimeTraceFail("JobSpecificationFormConfiguration line 85");
                // Accepting the value matches ValidateSpec, which also lets a name without a
                // configs entry pass by returning null.
                return true;
            }

            // Only the missing check and, for Measurement specs, the unit check run here. There is
            // no min/max check and no cross-field check, because this static path has no vrs to
            // compare against.
            SpecType type = GetSpecType(specToValidate);

            // The caller's raw value is checked as given. Unlike the instance overload used by
            // ValidateSpec, there is no fallback to an "ss" value, because this static path has no
            // vrs. An empty value passes only for String-typed or Nullable specs.
            if (!ValidateMissing(specToValidate, value))
            {
                return false;
            }

            // For any other type, including Number, the value passes once the missing check has
            // succeeded; no format check is done on this path.
            if (type == SpecType.Measurement)
            {
                // Runs the same static measurement check that ValidateSpec uses, so the entry's
                // PermitFraction, PermitZero, PermitNegative and allowed units apply. For
                // instance, "3/4" passes for a spec that permits fractions before any unit is
                // considered.
                if (!ValidateMeasurement(specToValidate, value))
                {
                    return false;
                }
            }

            // Reached when the value is present and either the spec is not a Measurement or its
            // format was accepted.
            return true;
        }

        /// <summary>
        /// Checks a single raw value for a numeric control without needing a vrs dictionary. There
        /// is no range step, so a value outside the entry's MinValue and MaxValue still passes here
        /// and is reported only by ValidateSpec through ValidateMinMax.
        /// </summary>
        public static bool QuickValidateNumber(string specToValidate, string value)
        {
            // Unlike QuickValidateMeasurement, an unknown spec is accepted here without any
            // logging.
            if (!configs.ContainsKey(specToValidate))
            {
                return true;
            }

            // Looked up only after the ContainsKey test above, since GetSpecType indexes configs
            // directly and would throw for an unknown name.
            SpecType type = GetSpecType(specToValidate);

            // Fails for an empty or null value unless the spec is String-typed or marked Nullable,
            // in which case the value continues to the type test below.
            if (!ValidateMissing(specToValidate, value))
            {
                return false;
            }

            // For a spec whose type is not Number, only the missing-value check applies, so any
            // non-empty text passes.
            if (type == SpecType.Number)
            {
                // Applies the integer checks in ValidateNumber: the text must pass ValidateInteger
                // and not be blank, then zero and negative values are tested against PermitZero
                // and PermitNegative. For example "0" fails for a spec whose PermitZero is unset.
                if (!ValidateNumber(specToValidate, value))
                {
                    return false;
                }
            }

            // Reached when the value is present and, for a Number spec, is an integer acceptable
            // to the entry's flags.
            return true;
        }

        /// <summary>
        /// Check a value against a spec.
        /// This is meant to check values for a specific Control that represents a 'pp' spec,
        /// and will not work like <see cref="QuickValidateMeasurement"/> for arbitrary 'pp' spec values.
        /// </summary>
        /// <returns>A message to display when the validation fails, otherwise null.</returns>
        public string ValidateSpec(string specToValidate)
        {
            // After "ppNew" is stripped, any name that parses as a BreakingChangesEnum member is
            // skipped before the configs lookup. Such names therefore never reach the
            // KeyNotFoundException paths below.
            if (Enum.TryParse(specToValidate.Replace("ppNew", ""), out BreakingChangesEnum _))
            {
                // Breaking changes are not yet handled in the interface.
                return null;
            }
            // A spec absent from the resource is logged and passes. Every later step indexes
            // configs directly, so this guard must stay before them.
            if (!configs.ContainsKey(specToValidate))
            {
                // Logged for diagnosis only; the user sees no message for such a spec.
                ErrorUtils.LogParameters(new object[] { "specToValidate", specToValidate });
                return null;
            }
            // The type decides the format check in the switch and whether ValidateMinMax runs; the
            // cross-field rule at the end is chosen by name instead.
            var type = GetSpecType(specToValidate);

            // Unvalidatable specs return before ComplexValidations as well, so a cross-field rule
            // keyed to a spec of this type would not run.
            if (type == SpecType.Unvalidatable)
            {
                return null;
            }

            // The missing check runs before the type-specific checks, so an empty non-nullable
            // value gets "Must have a value." rather than a format error.
            if (!ValidateMissing(specToValidate))
            {
                // The text does not name the spec; ValidateAllSpecs conveys which spec failed
                // through the dictionary key.
                return Localizer.Str("Must have a value.");
            }

            // Each case either returns a message or breaks to reach the range and cross-field
            // steps. A type not listed, such as Calculated, gets no format check and no range
            // check, and goes straight on to ComplexValidations.
            switch (type)
            {
                // String specs stop here. They never get min/max or cross-field validation.
                case SpecType.String:
                    return null;
                case SpecType.Measurement:
                    // The value comes through GetSpecValue, so an empty "pp" value is judged by
                    // its "ss" counterpart when that key exists.
                    if (!ValidateMeasurement(specToValidate))
                    {
                        return Localizer.Str("Invalid Measurement");
                    }
                    break;
                case SpecType.YesNo:
                    // ValidateYesNo reads vrs directly. A YesNo spec that passes still reaches
                    // ComplexValidations, where for example ppDiglot is checked against the job
                    // type.
                    if (!ValidateYesNo(specToValidate))
                    {
                        return Localizer.Str("Invalid Yes/No");
                    }
                    break;
                case SpecType.FontFamily:
                    // Only non-empty text is required; whether the family is installed is not
                    // checked here. For a FontFamily spec marked Nullable, an empty value passes
                    // ValidateMissing but then fails at this step.
                    if (!ValidateFont(specToValidate))
                    {
                        return Localizer.Str("Invalid Font Family");
                    }
                    break;
                case SpecType.FontStyle:
                    // Same presence test as for font families, made by ValidateStyle.
                    if (!ValidateStyle(specToValidate))
                    {
                        return Localizer.Str("Invalid Font Style");
                    }
                    break;
                case SpecType.Number:
                    // Number specs use the instance ValidateNumber, which reads the value through
                    // GetSpecValue and applies the entry's PermitZero and PermitNegative flags.
                    if (!ValidateNumber(specToValidate))
                    {
                        return Localizer.Str("This must be a number");
                    }
                    break;
            }

            // The range check runs only after the format check has passed, so parsing in
            // ValidateMinMax sees well-formed text.
            if (type == SpecType.Measurement || type == SpecType.Number)
            {
                // ValidateMinMax throws ArgumentException for any other type, so this guard on
                // Measurement and Number must stay in step with its switch.
                if (!ValidateMinMax(specToValidate))
                {
                    // The unit in the message is the spec's default unit. This matches
                    // ValidateMinMax, which compares the "ss" value expressed in that unit.
                    string desiredUnit = GetMeasuringUnitSuffix(GetDefaultUnit(specToValidate));
                    // Read again from configs so the message quotes the same bounds ValidateMinMax
                    // just compared against.
                    JobSpecsConfigurationEntry config = configs[specToValidate];
                    // A spec with neither bound set cannot normally fail the range check, so
                    // reaching this point is treated as an internal error rather than shown to the
                    // user.
                    if (config.MinValue == double.MinValue && config.MaxValue == double.MaxValue)
                    {
                        throw new ArgumentException("I don't know how you got here...");
                    }
                    // When only one bound is configured, the message names just that bound. For
                    // example, Min unset and Max 50 with unit mm gives "less than 50 mm".
                    if (config.MinValue == double.MinValue)
                    {
                        // string.Format uses the current culture, so a fractional bound such as
                        // 0.5 can print with a comma as decimal separator in some locales.
                        return string.Format(Localizer.Str("This field must be less than {0} {1}"), config.MaxValue, desiredUnit);
                    }
                    if (config.MaxValue == double.MaxValue)
                    {
                        // Example: MinValue 2, MaxValue unset and default unit pt give "This field
                        // must be greater than 2 pt".
                        return string.Format(Localizer.Str("This field must be greater than {0} {1}"), config.MinValue, desiredUnit);
                    }
                    // Example: bounds 2 and 10 with unit mm give "This field must be between 2 and
                    // 10 mm".
                    return string.Format(Localizer.Str("This field must be between {0} and {1} {2}"), config.MinValue, config.MaxValue, desiredUnit);
                }
            }

            // Cross-field rules run last, only after the spec's own type and range checks have all
            // passed. Each spec can therefore show only one message at a time.
            return ComplexValidations(specToValidate);
		}

        /// <summary>
        /// Needs both ppIDVersion and ppIDVersionRegion in vrs; a missing key throws
        /// KeyNotFoundException instead of producing a message. Contains depends on how
        /// IDApplicationVersion defines equality for the pair built here.
        /// </summary>
        private string ValidateID()
        {
            // The check uses both the version and the region, so a version that is installed but
            // in a different region (for example Roman instead of CJK) is reported as not
            // installed.
            if (!GetAllInstalledIDVersions().Contains(new IDApplicationVersion(vrs["ppIDVersion"], vrs["ppIDVersionRegion"])))
            {
                return Localizer.Str("The requested ID Version is not installed.");
            }

            return null;
        }

        /// <summary>
        /// Tests presence only, reading vrs directly rather than through GetSpecValue.
        /// </summary>
        private bool ValidateFont(string specName)
        {
            return !string.IsNullOrEmpty(vrs[specName]);
        }

        /// <summary>
        /// Same presence test as ValidateFont; the style name is not compared with the styles of
        /// the chosen font family.
        /// </summary>
        private bool ValidateStyle(string specName)
        {
            return !string.IsNullOrEmpty(vrs[specName]);
        }

        /// <summary>
        /// Reads vrs directly rather than through GetSpecValue; the "ss" fallback in GetSpecValue
        /// applies only to Measurement and Number specs, so the result would not differ.
        /// </summary>
        private bool ValidateYesNo(string specName)
        {
            // Besides "Yes" and "No", an empty value is accepted, case-sensitively. Any other
            // spelling fails.
            return vrs[specName] == "Yes" || vrs[specName] == "No" || string.IsNullOrEmpty(vrs[specName]);
        }

        /// <summary>
        /// Throws KeyNotFoundException for a name missing from configs. The quick validators and
        /// ValidateSpec test ContainsKey before calling it, and any other public caller passing an
        /// arbitrary name has to check first as well.
        /// </summary>
        public static SpecType GetSpecType(string specName)
        {
            return configs[specName].Type;
        }

        /// <summary>
        /// Returns the first failing cross-field rule for specName, or null. Sizes are compared in
        /// millimetres through the "mm" variant of each spec, so body and note sizes can be
        /// compared even though the user entered them in pt, fractions or percentages.
        /// </summary>
        private string ComplexValidations(string specName)
        {
            // These two values are read for every spec, even ones that do not use them. The "mm"
            // keys for ppFontSize and ppFontSizeNotes must therefore exist in vrs whenever a spec
            // reaches this method.
            double fontSize = GetMmValue("ppFontSize");
            double fontSizeNotes = GetMmValue("ppFontSizeNotes");

            // A name without a case falls to the default branch and returns null, meaning no
            // cross-field rule applies to it.
            switch (specName)
            {
                // Compared in mm through the "mm" forms of both sizes. Equal sizes pass because
                // the test is strictly greater than: 10 mm notes against a 10 mm body pass, 10.1
                // mm fail.
                case "ppFontSizeNotes":
                    if (GetMmValue(specName) > fontSize)
                    {
                        return Localizer.Str("The note font size cannot be larger than the body font size");
                    }
                    return null;
                case "ppSpacingInterline":
                    // With a 10 mm body font, the leading must lie between 5 mm and 40 mm
                    // inclusive.
                    if (GetMmValue(specName) < fontSize / 2 || GetMmValue(specName) > fontSize * 4)
                    {
                        return Localizer.Str("The body leading must be between 1/2 and 4x of the body font size.");
                    }
                    return null;
                case "ppSpacingInterlineNotes":
                    // Same half-to-four-times band as the body leading, measured against the note
                    // font size: with 3 mm notes the note leading must lie between 1.5 mm and 12
                    // mm inclusive.
                    if (GetMmValue(specName) < fontSizeNotes / 2 || GetMmValue(specName) > fontSizeNotes * 4)
                    {
                        return Localizer.Str("The note leading must be between 1/2 and 4x of the note font size.");
                    }
                    return null;
                case "ppMinSpaceBetweenBodyAndNotes":
                    // With a 4 mm note font, the body-to-notes space must lie between 0.8 mm and
                    // 16 mm inclusive.
                    if (GetMmValue(specName) < fontSizeNotes / 5 || GetMmValue(specName) > fontSizeNotes * 4)
                    {
                        return Localizer.Str("The body to note spacing must be between 1/5 and 4x of the note font size.");
                    }
                    return null;
                case "ppDiglotSecondaryProjectColWidth":
                    // Only the exact value "No" skips this rule. An empty or other value still
                    // runs the width check.
                    if (GetSpecValue("ppDiglot") == "No")
                    {
                        return null;
                    }
                    // This is the text width shared by both diglot columns. For example, a 148 mm
                    // page with 15 mm outside, 20 mm inside and 5 mm gutter gives 108 mm.
                    double colWidth = GetMmValue("ppPageWidth") - GetMmValue("ppMarginOutside") - GetMmValue("ppMarginInside") - GetMmValue("ppColumnGutter");
                    // The "ss" value is read as a percentage after "%" is removed. For example,
                    // "45%" becomes 45.
                    double secondColWidth = ParseDouble(vrs[ReplacePPPrefix(specName, "ss")].Replace("%", ""));
                    // Continuing the example, 45% of 108 mm is 48.6 mm and the other 55% is 59.4
                    // mm. Both are at least 20 mm, so the rule passes. A narrower page can fail on
                    // either side.
                    if ((secondColWidth / 100 * colWidth >= 20) && ((1 - (secondColWidth / 100)) * colWidth >= 20))
                    {
                        return null;
                    }
                    return Localizer.Str("Both columns must be at least 20 mm wide");
                case "ppColumnGutter":
                    // The body width excludes the gutter. For example, a 148 mm page with 15 mm
                    // and 20 mm margins gives 113 mm, so the gutter may be from 2 mm up to about
                    // 37.67 mm.
                    double dblBodyWidth = GetMmValue("ppPageWidth") - GetMmValue("ppMarginOutside") - GetMmValue("ppMarginInside");
                    double dblGutter = GetMmValue(specName);
                    // Both ends are inclusive, so exactly 2 mm passes. With the 113 mm body width
                    // from the example above, a gutter of 37.6 mm passes and one of 38 mm fails.
                    if (dblGutter >= 2 && dblGutter <= dblBodyWidth / 3)
                    {
                        return null;
                    }
                    return Localizer.Str("The gutter must be between 2 mm and a third of the page width");
                case "ppIDVersionRegion":
                    // The region is compared with the exact strings "CJK" and "Middle East",
                    // ordinally and case-sensitively.
                    string selectedRegion = vrs["ppIDVersionRegion"];
                    // The checks run in order and the first failure is returned. For example, a
                    // CJK Grid job that is also RTL reports only the CJK requirement.
                    if (vrs["ppJobType"] == "CJKGrid" && selectedRegion != "CJK")
                    {
                        // The conflict is reported under the region spec; ppJobType has no case in
                        // this switch, so it gets no message of its own.
                        return Localizer.Str("You must use InDesign CJK to typeset a CJK Grid project.");
                    }
                    
                    // ppRTL must be exactly "Yes" to trigger the Middle East requirement; any
                    // other text skips it.
                    if (vrs["ppRTL"] == "Yes" && selectedRegion != "Middle East")
                    {
                        return Localizer.Str("You must use InDesign Middle East to typeset a RTL project.");
                    }

                    // Each secondary check is skipped when its object is null. A diglot whose
                    // secondary project or job could not be loaded therefore passes here, and that
                    // failure is reported under the diglot project and job specs instead.
                    if (vrs["ppDiglot"] == "Yes")
                    {
                        // The secondary job's ppJobType is read with the indexer, so that key must
                        // exist in its saved specs whenever they were loaded.
                        if (vrsSecondary != null && vrsSecondary["ppJobType"] == "CJKGrid" && selectedRegion != "CJK")
                        {
                            return Localizer.Str("You must use InDesign CJK to typeset a CJK Grid secondary project.");
                        }
                        // The secondary text's direction comes from its Paratext language
                        // settings, whereas the primary check above relies on the ppRTL spec.
                        if (scrTextSecondary != null && scrTextSecondary.Language.RightToLeft && selectedRegion != "Middle East")
                        {
                            return Localizer.Str("You must use InDesign Middle East to typeset a diglot using a RTL project.");
                        }
                    }

                    return null;
                case "ppSpacingWordSquash":
                case "ppSpacingGlyphScaleSquash":
                case "ppSpacingLetterSquash":
                    // The name is derived from specName. For example, "ppSpacingWordSquash"
                    // becomes "ppSpacingWord", the label becomes "Word", and the value is compared
                    // with "ppSpacingWordBasic". The three case labels must keep this naming
                    // pattern.
                    string specSquashName = EnsureNotEndsWith(specName, "Squash");
                    // For "ppSpacingGlyphScaleSquash" this yields "GlyphScale", which is the label
                    // shown in the message.
                    string squashingName = EnsureNotStartsWith(specSquashName, "ppSpacing");
                    // Both values go through GetSpecValue, which throws if the matching Basic key
                    // is missing from vrs, so the Basic spec must be present whenever a Squash
                    // spec is validated.
                    double squashDesired = ParseDoublePercent(GetSpecValue(specName));
                    double squashBasic = ParseDoublePercent(GetSpecValue(specSquashName + "Basic"));
                    // An equal value passes. Only a minimum above the desired value fails, for
                    // example squash 95% against basic 90%.
                    if (squashDesired > squashBasic)
                    {
                        // The template uses {0} twice, so the label fills both places, for example
                        // "The Letter spacing minimum must be less than the desired Letter
                        // spacing."
                        return string.Format(Localizer.Str("The {0} spacing minimum must be less than the desired {0} spacing."), squashingName);
                    }
                    return null;
                case "ppSpacingWordStretch":
                case "ppSpacingGlyphScaleStretch":
                case "ppSpacingLetterStretch":
                    // Mirror of the squash case: "ppSpacingLetterStretch" becomes
                    // "ppSpacingLetter", the label becomes "Letter", and the comparison is with
                    // "ppSpacingLetterBasic".
                    string specStretchName = EnsureNotEndsWith(specName, "Stretch");
                    string stretchingName = EnsureNotStartsWith(specStretchName, "ppSpacing");
                    double stretchDesired = ParseDoublePercent(GetSpecValue(specName));
                    double stretchBasic = ParseDoublePercent(GetSpecValue(specStretchName + "Basic"));
                    // An equal value passes. Only a maximum below the desired value fails, for
                    // example stretch 95% against basic 100%.
                    if (stretchDesired < stretchBasic)
                    {
                        // The label fills both {0} places as in the squash message, for example
                        // "The Word spacing maximum must be greater than the desired Word
                        // spacing."
                        return string.Format(Localizer.Str("The {0} spacing maximum must be greater than the desired {0} spacing."), stretchingName);
                    }
                    return null;
                case "ppDiglot":
                    // Any job type starting with "Custom", including extended custom layouts,
                    // conflicts with a diglot.
                    if (vrs["ppJobType"].StartsWith("Custom", StringComparison.Ordinal) && vrs["ppDiglot"] == "Yes")
                    {
                        return Localizer.Str("A custom layout cannot be used for a diglot publication.");
                    }
                    return null;
                // Each diglot-only rule below treats only the exact value "No" as off, so an empty
                // ppDiglot value still runs these checks.
                case "ppDiglotSecondaryProject":
                    if (GetSpecValue("ppDiglot") == "No")
                    {
                        return null;
                    }
                    // This compares with "" only. GetSpecValue returns the stored text unchanged
                    // for non-numeric types, so a null stored value does not match here.
                    if(GetSpecValue(specName) == "")
                    {
                        return Localizer.Str("This value must be populated in a diglot.");
                    }
                    // The value is non-empty, but the constructor could not find a project with
                    // that GUID.
                    if(scrTextSecondary == null)
                    {
                        return Localizer.Str("Could not find the selected Paratext Project.");
                    }
                    return null;
                case "ppDiglotSecondaryProjectJob":
                    if (GetSpecValue("ppDiglot") == "No")
                    {
                        return null;
                    }
                    if (GetSpecValue(specName) == "")
                    {
                        return Localizer.Str("This value must be populated in a diglot.");
                    }
                    // The secondary job's own saved specs are checked, not the primary's. This
                    // only runs when those specs were loaded in the constructor.
                    if (vrsSecondary != null && vrsSecondary["ppChineseJapaneseLayout"] == "Vertical")
                    {
                        return Localizer.Str("The secondary job cannot be vertical.");
                    }
                    return null;
                // These three specs share one rule: in a diglot each must be non-empty, and their
                // actual values are not checked further here.
                case "ppDiglotPgNumSource":
                case "ppDiglotRunningHeaderSource":
                case "ppDiglotRespectVersification":
                    if (GetSpecValue("ppDiglot") == "No")
                    {
                        return null;
                    }
                    if (GetSpecValue(specName) == "")
                    {
                        return Localizer.Str("This value must be populated in a diglot.");
                    }
                    return null;
                case "ppPageBinding":
                    // Binding is enforced only for a Middle East region. The two flags are cleared
                    // in the opposite sense to their names. Any RTL project clears primaryRTL and
                    // any LTR project clears secondaryRTL. So secondaryRTL stays true only when
                    // every involved text is RTL, and primaryRTL stays true only when every
                    // involved text is LTR. A mixed diglot clears both flags and accepts either
                    // binding.
                    if (vrs["ppIDVersionRegion"].StartsWith("Middle", StringComparison.Ordinal))
                    {
                        // Both flags start true and each project involved clears one. Example: an
                        // RTL primary with no diglot clears primaryRTL and leaves secondaryRTL
                        // true, so the binding must then start with "Right".
                        bool primaryRTL = true;
                        bool secondaryRTL = true;
                        if (scrText.Language.RightToLeft)
                        {
                            primaryRTL = false;
                        }
                        else
                        {
                            secondaryRTL = false;
                        }

                        // The secondary project counts only when diglot is "Yes" and it was found.
                        if ((vrs["ppDiglot"] == "Yes") && (scrTextSecondary != null))
                        {
                            if (scrTextSecondary.Language.RightToLeft)
                            {
                                primaryRTL = false;
                            }
                            else
                            {
                                secondaryRTL = false;
                            }
                        }
                        // Read directly from vrs. The tests below are ordinal, case-sensitive
                        // prefix tests, so a value starting "right" in lower case would not match
                        // "Right".
                        string pageBindingValue = vrs["ppPageBinding"];
                        // The check is a prefix match on the binding value, so any value starting
                        // with "Right" satisfies an all-RTL layout.
                        if (secondaryRTL && !pageBindingValue.StartsWith("Right", StringComparison.Ordinal))
                        {
                            return Localizer.Str("The Scripture is Right to Left so you should specify Right to Left binding.");
                        }

                        // An all-LTR set of projects in a Middle East region reaches this test,
                        // and the binding must then start with "Left".
                        if (primaryRTL && !pageBindingValue.StartsWith("Left", StringComparison.Ordinal))
                        {
                            return Localizer.Str("The Scripture is Left to Right so you should specify Left to Right binding.");
                        }
                    }
                    return null;
                default:
                    return null;
            }
        }

        /// <summary>
        /// Gets the Mm (millimeter) value of an 'mm' Spec using this object's <see cref="vrs"/>
        /// </summary>
        /// <param name="specName">'mm' Spec name to get the value of.</param>
        private double GetMmValue(string specName)
        {
            // Reads the "mm" counterpart of the spec, for example ppFontSize becomes mmFontSize.
            // It throws if that key is missing from vrs.
            return ParseDouble(vrs[ReplacePPPrefix(specName, "mm")]);
        }

        /// <summary>
        /// ValidateSpec uses it to name the unit in range messages. Like the other lookups here, it
        /// throws KeyNotFoundException for a name not in configs.
        /// </summary>
        public static MeasuringUnits GetDefaultUnit(string specName)
        {
            return configs[specName].DefaultUnit;
        }

        /// <summary>
        /// Returns DefaultStyleName from the entry as parsed from the resource line, with no
        /// fallback for unknown names.
        /// </summary>
        public static string GetDefaultStyle(string specName)
        {
            return configs[specName].DefaultStyleName;
        }

        /// <summary>
        /// Returns ReferenceFontName from the entry, again indexing configs directly, so an unknown
        /// name throws.
        /// </summary>
        public static string GetStyleReferenceFont(string specName)
        {
            return configs[specName].ReferenceFontName;
        }

        /// <summary>
        /// Names come out in Dictionary enumeration order, which is not specified to follow the
        /// order of lines in the resource. A new list is returned on each call.
        /// </summary>
        public static List<string> GetFieldNamesOfType(SpecType type)
        {
            return configs.Where(config => config.Value.Type == type).Select(config => config.Key).ToList();
        }

        /// <summary>
        /// True when the parsed value lies in [MinValue, MaxValue]. Bounds left unset appear as
        /// double.MinValue and double.MaxValue, as ValidateSpec's message code tests, and they
        /// admit any finite value.
        /// </summary>
        private bool ValidateMinMax(string specName)
        {
            // Assigned in both non-throwing branches of the switch below.
            string value;
            // Bounds are compared against the "ss" value for measurements, which is expressed in
            // the spec's default unit. For numbers, the value from GetSpecValue is used instead.
            switch (configs[specName].Type)
            {
                case SpecType.Measurement:
                    // Read with the indexer, not GetSpecValue, so the "ss" key must exist for a
                    // Measurement spec or this throws; an empty "pp" value does not change what is
                    // compared.
                    value = vrs[ReplacePPPrefix(specName, "ss")];
                    break;
                case SpecType.Number:
                    // GetSpecValue returns the "pp" text, or the "ss" text when the "pp" value is
                    // empty and that key exists.
                    value = GetSpecValue(specName);
                    break;
                default:
                    // ValidateSpec calls this only for Measurement and Number, so this is reached
                    // only if some other caller passes a different type.
                    throw new ArgumentException(specName + " is not allowed to have a min/max.");
            }

            // The parsed value is compared inclusively. For example, with bounds 2 to 10, the
            // values 2 and 10 both pass.
            double shortVal = SafeParseDouble(value);
            JobSpecsConfigurationEntry config = configs[specName];
            // Example: MinValue 6 and MaxValue 72 with value "5" give false; with "72" they give
            // true.
            return shortVal >= config.MinValue && shortVal <= config.MaxValue;
        }

        /// <summary>
        /// Gets the value of a spec using this object's <see cref="vrs"/>.
        /// </summary>
        /// <returns>"" when <see cref="vrs"/> contains '<paramref name="specName"/>' with an empty value.</returns>
        /// <exception cref="KeyNotFoundException">When <see cref="vrs"/> does not contain '<paramref name="specName"/>'.</exception>
		private string GetSpecValue(string specName)
		{
			// If the stored value is empty for a Measurement or Number spec, the "ss" variant is
			// used instead when it exists. A missing key throws, as documented above.
			string val = vrs[specName];
            // Looked up before the emptiness test, so a name absent from configs throws here even
            // when vrs holds a value for it.
            SpecType type = GetSpecType(specName);
            if (string.IsNullOrEmpty(val))
            {
                if (type == SpecType.Measurement || type == SpecType.Number)
                {
                    string shortSpecName = ReplacePPPrefix(specName, "ss");
                    // TryGetValue tolerates a missing "ss" key; the empty "pp" value is then
                    // returned below.
                    if (vrs.TryGetValue(shortSpecName, out string shortVal))
                    {
                        // The "ss" text may itself be empty or null and is returned as it is.
                        return shortVal;
                    }
                }
            }
            // For other types, or when the "pp" value is non-empty, the stored text is returned
            // unchanged, null included.
            return val;
		}

        /// <summary>
        /// The value comes through GetSpecValue, so a Measurement or Number spec with an empty "pp"
        /// value but a non-empty "ss" value counts as present.
        /// </summary>
        private bool ValidateMissing(string specName)
        {
            return ValidateMissing(specName, GetSpecValue(specName));
        }

        /// <summary>
        /// Static so the quick validators can use it without a vrs dictionary; it depends only on
        /// configs and the value passed in.
        /// </summary>
        private static bool ValidateMissing(string specName, string value)
        {
            // Each caller reaches this only after checking configs.ContainsKey for the name, so
            // the indexer does not throw on those paths.
            JobSpecsConfigurationEntry config = configs[specName];
            // String specs and specs marked Nullable always pass. All others need a non-empty
            // value.
            return GetSpecType(specName) == SpecType.String || config.Nullable || !string.IsNullOrEmpty(value);
        }

        /// <summary>
        /// Like ValidateMissing, reads the value through GetSpecValue, so the "ss" fallback
        /// applies.
        /// </summary>
        private bool ValidateMeasurement(string specName)
        {
            return ValidateMeasurement(specName, GetSpecValue(specName));
        }

        /// <summary>
        /// Static core shared by ValidateSpec, through the overload above, and by
        /// QuickValidateMeasurement.
        /// </summary>
        private static bool ValidateMeasurement(string specName, string value)
		{
			// The entry's PermitFraction, PermitZero and PermitNegative flags and its list of
			// valid measuring units decide everything below.
			JobSpecsConfigurationEntry config = configs[specName];
			// For specs that allow fractions, a valid fraction such as "3/4" passes immediately,
			// without any unit check.
			if (config.PermitFraction && ValidateFraction(value))
			{
				return true;
			}

			// The third argument requires a strictly positive value when neither zero nor
			// negatives are allowed. The fourth requires a non-negative value whenever negatives
			// are not allowed.
			return Utilities.ParseUtilities.ValidateMeasurement(value, config.GetValidMeasuringUnits(), !config.PermitZero && !config.PermitNegative, !config.PermitNegative, false);
		}

        /// <summary>
        /// Reads through GetSpecValue, so an empty "pp" value is checked in its "ss" form when that
        /// key exists.
        /// </summary>
        private bool ValidateNumber(string specName)
        {
            return ValidateNumber(specName, GetSpecValue(specName));
        }

        /// <summary>
        /// Static core shared by ValidateSpec and QuickValidateNumber; it checks format and sign
        /// only.
        /// </summary>
        private static bool ValidateNumber(string specName, string value)
        {
            JobSpecsConfigurationEntry config = configs[specName];
            // Whitespace-only text fails here even if ValidateInteger would accept it, so
            // ParseInteger below only sees real digits.
            if (!ValidateInteger(value) || string.IsNullOrWhiteSpace(value))
            {
                return false;
            }

            // Parsed only after the checks above have accepted the text.
            int intVal = ParseInteger(value);
            // Zero and negatives are checked independently. With PermitNegative set but PermitZero
            // unset, -3 passes but 0 fails.
            if (intVal == 0 && !config.PermitZero)
            {
                return false;
            }
            if (intVal < 0 && !config.PermitNegative)
            {
                return false;
            }

            // Range bounds are applied separately, by ValidateMinMax from ValidateSpec.
            return true;
        }

        /// <summary>
        /// Example: "linkLabelFont" and "Font" look up the same "Font" entry, so a link label needs
        /// no entry of its own.
        /// </summary>
        public static string GetHelpMessage(string specName)
        {
            // Controls named "linkLabel..." share the help text of the spec with the same suffix.
            string name = EnsureNotStartsWith(specName, "linkLabel");
            // The HelpDictionary property builds the whole dictionary on its first access, so the
            // first help request also pays for building every hint.
            if (!HelpDictionary.ContainsKey(name))
            {
                ErrorUtils.LogParameters(new object[] { "specName", specName, "lookupName", name });
                // The trace text is fixed; the lookup name logged on the line above identifies
                // which control lacked help.
                ErrorUtils.FirstTimeTraceFail("There is no help message configured for this control.");
                // An unknown control gets a localized fallback message instead of an exception, so
                // the help link still works.
                return Localizer.Str("Sorry. Help is missing for this control.");
            }
            // Reads the same cached dictionary that the ContainsKey test used.
            return HelpDictionary[name];
        }

        /// <summary>
        /// Names come from configs keys, so only specs listed in the resource appear; group labels
        /// and control names that have help text are not included.
        /// </summary>
        public static HashSet<string> GetConfiguredControls()
        {
            // Calculated specs are excluded because no control edits them directly.
            return configs.Where(c => c.Value.Type != SpecType.Calculated).Select(c => c.Key).ToHashSet();
        }

        /// <summary>
        /// Builds one text per spec, group label or control name. Each piece passes through
        /// Localizer.Str when the dictionary is built, and HelpDictionary keeps that first result,
        /// so the texts are not rebuilt afterwards.
        /// </summary>
        private static Dictionary<string, string> PopulateHelpDictionary()
        {
            // The unit suffixes are localized once per build of the dictionary and appended to
            // each hint on its own line.
            string defTemplate = Localizer.Str("(default units: {0})");
            // Example: if Localizer.Str returns the template unchanged, tMm reads "(default units:
            // mm)".
            string tMm = string.Format(defTemplate, "mm");
            string tPt = string.Format(defTemplate, "pt");
            string tEm = string.Format(defTemplate, "em");
            // The fraction and line suffixes have their own strings rather than going through
            // defTemplate.
            string tFraction = Localizer.Str("(default units: fraction)");
            string tLine = Localizer.Str("(default units: line/lines)");
            // The symbol is passed as a format argument rather than being part of the text handed
            // to Localizer.Str.
            string tPermiYuen = string.Format(Localizer.Str("(default units: per mille ({0}))"), "‰");
            string tDegree = string.Format(Localizer.Str("(default units: degrees ({0}))"), "°");
            string tPercentOpt = string.Format(Localizer.Str("(default units: percent ({0}))"), "%");
            // A new dictionary per call; the HelpDictionary property stores the first one built.
            Dictionary <string, string> hints = new Dictionary<string, string>();
            // Keys are control or spec names as GetHelpMessage looks them up. Group labels such as
            // "Font" or "Header" are included alongside the specs. A repeated key keeps the last
            // assignment.
            hints["ppPtwProject"] = Localizer.Str("Select the Paratext project you wish to typeset. Only registered projects appear in this list.");
            // ValidateAllSpecs stores ValidateID's message under this same key.
            hints["ppIDVersion"] = Localizer.Str("Select the installed InDesign version to use for this job.");
            // The region chosen here is checked by the ppIDVersionRegion rule against the job
            // type, RTL and diglot settings, and a region starting with "Middle" switches on the
            // ppPageBinding rule.
            hints["ppIDVersionRegion"] = Localizer.Str("Selecting the InDesign feature set required for this job — Roman (Standard), Middle East, or CJK. The selection will cause some feature-specific job specifications to be enabled or disabled elsewhere in this interface. Publishing Assistant will automatically enable the selected feature set for InDesign on your system.");
            hints["ppJobName"] = Localizer.Str("Select an existing typesetting job. The interface will be filled with the job's most recent saved specifications.");
            // Job type values matter to the cross-field rules: "CJKGrid" requires the CJK region,
            // and any value starting with "Custom" is rejected for a diglot.
            hints["ppJobType"] = Localizer.Str("Select the job type for this job. Selecting 'CJK Grid' will update the Basic Setup tab to show grid specification options. Selecting a 'Custom Layout' option will cause an 'Edit Page Layout' button to appear below Margins (bottom, left). Selecting 'Custom Layout - Extended' will cause a tab for 'Extended Notes' specifications to appear at the left below Notes/Xrefs.");
            // Keys named after controls, such as radio buttons, are looked up by GetHelpMessage
            // using the exact control name.
            hints["radioButtonNoTemplate"] = Localizer.Str("Select 'None' to perform all text formatting based on the values currently configured in the job specifications interface (only).");
            hints["radioButtonCurrentTxt"] = Localizer.Str("Select 'Apply Styles Saved in Current.txt and ObjectStylesMasterDoc.idml' to supplement the current job specifications with the customizations found in current.txt and ObjectStylesMasterDoc.idml. These files will exist in the current job folder if style changes were previously applied to InDesign documents and exported to current.txt. This option is not available if these files are not found in the job folder.") + Environment.NewLine + Environment.NewLine + Localizer.Str("See the topic on 'Applying InDesign Style Changes' in the User Manual.");
            // The page width is read in mm by the gutter and diglot column-width rules.
            hints["ppPageWidth"] = Localizer.Str("Enter the page width.") + Environment.NewLine + tMm;
            hints["ppPageHeight"] = Localizer.Str("Enter the page height.") + Environment.NewLine + tMm;
            hints["ppNumberOfColumns"] = Localizer.Str("Select 1 or 2 columns for the body text layout. Column specification options are disabled if you are working with a Custom Layout job.");
            // The range actually enforced is in the ppColumnGutter rule of ComplexValidations.
            hints["ppColumnGutter"] = Localizer.Str("If you selected 2 body text columns, enter the amount of space between the columns.") + Environment.NewLine + tMm;
            hints["ppColumnGutterRule"] = Localizer.Str("Check to generate a vertical rule in the gutter between body text columns.");
            // Whether a negative value is accepted is decided by PermitNegative in the spec's
            // configuration entry, not by this text.
            hints["ppColumnGutterRuleBottomOffset"] = Localizer.Str("Enter the amount to offset the bottom of the vertical gutter rule from the bottom line baseline. A negative value raises the bottom of the rule and a positive value lowers it.") + Environment.NewLine + tMm;
            hints["ppColumnGutterRuleTopOffset"] = Localizer.Str("Enter the amount to offset the top of the vertical gutter rule from the top line baseline. A positive value raises the top of the rule and a negative value lowers it.") + Environment.NewLine + tMm;
            hints["ppMarginTop"] = Localizer.Str("Enter the top margin. In PA7, the top margin is the distance between the top of the page and the top of the running header text. It is the empty space above all text. The final top margin may be adjusted by the Optimize Fit utility.") + Environment.NewLine + tMm;
            hints["ppMarginBottom"] = Localizer.Str("Enter the bottom margin. The final bottom margin may be adjusted by the Optimize Fit utility.") + Environment.NewLine + tMm;
            // The inside and outside margins are both subtracted from the page width by the gutter
            // and diglot column-width rules.
            hints["ppMarginInside"] = Localizer.Str("Enter the inside margin.") + Environment.NewLine + tMm;
            hints["ppMarginOutside"] = Localizer.Str("Enter the outside margin.") + Environment.NewLine + tMm;
            hints["ppGridStartingPoint"] = Localizer.Str("Select a 'starting point' for the text grid ('Top/Outside', 'Top/Inside', 'Bottom/Outside', 'Bottom/Inside'). Then enter the amount for the selected margins in the fields below the menu. The opposite corner margins are automatically calculated and displayed (not editable) based on the number of characters and lines in the grid, plus any line or character aki amounts.") + Environment.NewLine + Environment.NewLine + Localizer.Str("You can also specify that the grid should be centered ('Center Vertically', 'Center Horizontally', 'Center Completely').");
            // "Font", "Style", "Size", "Leading" and "Header" are group labels without a "pp"
            // prefix, so ValidateAllSpecs never sees them and they only need an entry in this
            // dictionary.
            hints["Font"] = Localizer.Str("Select the default font family for Header, Body, and Notes.");
            hints["Style"] = Localizer.Str("Select the default font style for Header, Body, and Notes.");
            hints["Size"] = Localizer.Str("Select the default font size for Header, Body, and Notes.");
            hints["Leading"] = Localizer.Str("Select the default amount of leading (line spacing) for Header, Body, and Notes.");
            hints["Header"] = Localizer.Str("Select the default font family, font style, size, and leading for running header text.");
            hints["ppFontRunningHeaderName"] = Localizer.Str("Select the font family to use for running headers. The menu lists fonts recognized by InDesign, which may not include all fonts installed on your system.");
            hints["ppFontRunningHeaderStyle"] = Localizer.Str("Select the font style to use for running headers. The menu lists only styles provided by the selected header font family, plus options for generating '+Fake' styles for Bold and Italic if these styles do not appear to be available in the font.");
            hints["ppFontRunningHeaderSize"] = Localizer.Str("Enter the size of the font to use for running headers.") + Environment.NewLine + tPt;
            hints["ppSpacingInterlineHeader"] = Localizer.Str("Enter the amount of space required for the height of the running header text, which is the distance measured from the text baseline to top of the text's ascenders. This field accepts units of 'em' (based on the running header font size). Leave blank to use a default of '0.7 em'.") + Environment.NewLine + tEm;
            hints["ppRunningHeaderSpaceBelow"] = Localizer.Str("Enter the amount of space between the bottom of the running header and the top of the body text frame. Use units of a fraction (e.g. 3/4), 'line', or '%' (based on body text leading), or a specific amount of 'mm' or 'pt'. Leave blank to use a default of '1 line'. This value also sets the amount of space between the bottom of the body text frame and footer text (if enabled).") + Environment.NewLine + tLine;
            // Another group label; "Body" and "Notes" follow the same pattern as "Header".
            hints["Body"] = Localizer.Str("Select the default font family, font style, size, and leading for body text.");
            hints["ppFontName"] = Localizer.Str("Select the font family to use for body text. The menu lists fonts recognized by InDesign, which may not include all fonts installed on your system.");
            hints["ppFontStyle"] = Localizer.Str("Select the font style to use for body text. The menu lists only styles provided by the selected body font family, plus options for generating '+Fake' styles for Bold and Italic if these styles do not appear to be available in the font.");
            // The body font size, in its "mm" form, is the reference for the note size and body
            // leading rules in ComplexValidations.
            hints["ppFontSize"] = Localizer.Str("Enter the size of the font to use for body text.") + Environment.NewLine + tPt;
            // The enforced band is half to four times the body font size, both compared in mm.
            hints["ppSpacingInterline"] = Localizer.Str("Enter the amount of leading (line spacing) to use for body text. The final leading amount may be adjusted when using the Optimize Fit utility.") + Environment.NewLine + tPt;
            // The enforced band is one fifth to four times the note font size, compared in mm.
            hints["ppMinSpaceBetweenBodyAndNotes"] = Localizer.Str("Enter the minimum amount of space between the body text and the notes text. Use units of a fraction (e.g. 3/4), 'line', or '%' (based on body text leading), or a specific amount of 'mm' or 'pt'. Leave blank to use a default of '3/4'.") + Environment.NewLine + tFraction;
            hints["Notes"] = Localizer.Str("Select the default font family, font style, size, and leading for notes and cross references text.");
            hints["ppFontNoteName"] = Localizer.Str("Select the font family to use for notes and cross reference text. The menu lists fonts recognized by InDesign, which may not include all fonts installed on your system.");
            hints["ppFontNoteStyle"] = Localizer.Str("Select the font style to use for notes and cross reference text. The menu lists only styles provided by the selected notes font family, plus options for generating '+Fake' styles for Bold and Italic if these styles do not appear to be available in the font.");
            // The note size is rejected when its mm value exceeds the body size's mm value.
            hints["ppFontSizeNotes"] = Localizer.Str("Enter the size of the font to use for notes and cross-reference text. Use units of a fraction (e.g. 3/4), or '%' (based on the body text font size), or a specific amount in points ('pt').") + Environment.NewLine + tPt;
            // Assembled from three Localizer.Str calls plus the fraction suffix, so each paragraph
            // is looked up separately.
            hints["ppSpacingInterlineNotes"] = Localizer.Str("Enter the amount of leading (line spacing) to use for notes and cross references. Use units of a fraction (e.g. 3/4), 'em', 'line', or '%' (based on body text leading), or a specific amount in 'pt'.") + Environment.NewLine + Environment.NewLine
                + Localizer.Str("If you decide to calculate this value as a percentage of the body text line spacing, it is best if the calculation is based on a common ratio of whole numbers, such 75%, 80%, or 66.6666%. For example: at 75%, four footnote lines will occupy the space of exactly three lines of body text.")
                + Environment.NewLine + Environment.NewLine + Localizer.Str("Leave blank to use a default of '3/4'.") + Environment.NewLine + tFraction;
            hints["ppDescenderPadding"] = Localizer.Str("Enter the amount of space required for character descenders to fit within the body text area, above the bottom margin. This field only accepts units of 'em' (based on body text font size). Leave blank to use a default of '0.3 em' (0.3 of the body text pt size).") + Environment.NewLine + tEm;
            hints["ppNoteFrameBottomOffset"] = Localizer.Str("By default, Publishing Assistant calculates and applies an offset to the bottom of the notes frame in order to align the bottom notes and body text baselines.")
                + Environment.NewLine + Environment.NewLine + Localizer.Str("Enter the amount of additional offset to apply to the bottom of the note text frame, so that the bottom notes text baseline is adjusted higher or lower than the bottom body text baseline. A negative value can be used to lower the bottom notes text baseline, however a negative offset cannot exceed the amount of the default calculated offset. For most jobs, the calculated offset works well.")
                + Environment.NewLine + Environment.NewLine + Localizer.Str("Leave blank to use a default of '0 mm'") + Environment.NewLine + tMm;
            hints["ppHasFooter"] = Localizer.Str("Check if the layout includes footer text. The amount of space between the bottom of the body text frame and footer is equal to the 'Space Between Header and Body'");
            // The ppDiglotSecondaryProjectJob rule reads this key from the secondary job's saved
            // specs and rejects "Vertical" there.
            hints["ppChineseJapaneseLayout"] = Localizer.Str("Select the direction for the text layout.") + Environment.NewLine + Localizer.Str("Selecting 'Horizontal' results in a layout where lines of text flow top-to-bottom within each column, and characters flow left-to-right within each line.") + Environment.NewLine + Environment.NewLine + Localizer.Str("Selecting 'Vertical' results in a layout where lines of text flow right-to-left within each column, and characters flow top-to-bottom within each line.");
            hints["ppHeaderLocation"] = Localizer.Str("Select the position for the running header.") + Environment.NewLine + Localizer.Str("Select 'Top' to set the running header in horizontal row of text at the top of the page, inside the top margin.") + Environment.NewLine + Environment.NewLine + Localizer.Str("Select 'Outside' to set the running header in a vertical column of text at the outside edge of the page, inside the outside margin.");
            hints["ppLineAki"] = Localizer.Str("Enter the amount of space to add between lines of body text.") + Environment.NewLine + tPt;
            hints["ppCharacterAki"] = Localizer.Str("Enter the amount of space to add between each character within a line of body text.") + Environment.NewLine + tPt;
            hints["ppGridCharacters"] = Localizer.Str("Enter the number of characters which should be set within each line of text.");
            hints["ppGridLines"] = Localizer.Str("Enter the number of lines of text which should be set within each column.");
            hints["ppLineAkiNotes"] = Localizer.Str("Enter the amount of space to add between lines of notes text.") + Environment.NewLine + tPt;
            hints["ppCharacterAkiNotes"] = Localizer.Str("Enter the amount of space to add between each character within a line of notes text.") + Environment.NewLine + tPt;
            hints["checkBoxOptimizeFit"] = Localizer.Str("Check to enable the 'Optimize Fit' utility. An 'optimized' fit exists when a whole number of lines of body text fit evenly within the body frame height. To achieve this, the body frame height should be a multiple of the body text leading, with a small amount of additional padding added so that character descenders fit within the body text area, above the bottom margin.") + Environment.NewLine + Environment.NewLine +
                Localizer.Str("Enabling 'Optimize Fit' causes checkboxes to appear beside the specification values which PA can adjust to optimize the fit. Select the values to adjust and then click 'Adjust'. See the 'Setting Job Specifications > Basic Setup' topic in the User Manual for more detail on using Optimize Fit.");
            hints["ppChapterNumber"] = Localizer.Str("This option applies to all books except Psalms. Select 'Drop Cap' to format chapter numbers as a two-line drop cap. Select 'Heading' to format as headings. Configure the 'Heading Format' below. Select 'Inline' to include the chapter number inline with the text at the beginning of the first chapter paragraph.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("With both Drop Cap and Inline options, a character style (cnum) is applied to the chapter number to enable simple adjustments to the formatting of the number.");
            hints["ppChapterString"] = Localizer.Str("This option applies to all books except Psalms. If you selected Heading for the chapter format, enter the string to add before the chapter number in a chapter heading, for example: 'Chapter', 'Chapitre', 'Capítulo'. Leave blank to show only the chapter number in the heading.");
            hints["ppSingleChapterBookHideChapterNum"] = Localizer.Str("Check to hide the chapter number for books which have only one chapter.");
            hints["ppVerseFirstInChapterDisplay"] = Localizer.Str("Check to show the first verse number in each chapter. Un-check to hide the first verse number. In single chapter books, the first verse number is always shown.");
            hints["ppChapterNumberScriptName"] = Localizer.Str("Select a script/numbering system to be used for chapter numbers.");
            hints["ppPsalmsChapterNumber"] = Localizer.Str("Select 'Drop Cap' to format Psalm numbers as a two-line drop cap. Select 'Heading' to format as headings. Configure the 'Heading Format' below. Select 'Inline' to include the Psalm number inline with the text at the beginning of the first line of the Psalm.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("With both Drop Cap and Inline options, a character style (cnum) is applied to the Psalm number to enable simple adjustments to the formatting of the number.");
            hints["ppPsalmString"] = Localizer.Str("If you selected Heading for the Psalm format, enter the string to add before the Psalm number in the heading, for example: 'Psalm', 'Psaume', 'Salmo'. Leave blank to show only the Psalm number in the heading.");
            hints["ppPsalmsVerseFirstInChapterDisplay"] = Localizer.Str("Check to show the first verse number in each Psalm. Un-check to hide the first verse number.");
            hints["ppFontTitleHeadingChapterName"] = Localizer.Str("Select the font family to use for chapter or Psalm headings. The menu lists fonts recognized by InDesign, which may not include all fonts installed on your system.");
            hints["ppFontTitleHeadingChapterStyle"] = Localizer.Str("Select the font style to use for chapter or Psalm headings. The menu lists only styles provided by the selected heading font, plus options for generating '+Fake' styles for Bold and Italic if these styles do not appear to exist in the font family.");
            hints["ppFontTitleHeadingChapterSize"] = Localizer.Str("Enter the size of the font to use for chapter or Psalm headings. Leave blank to use a default of the body text font size.") + Environment.NewLine + tPt;
            hints["ppSpacingTitleHeadingChapterInterline"] = Localizer.Str("Enter the amount of leading (line spacing) to use for chapter or Psalm headings. Use units of a fraction (e.g. 3/4), 'em', 'line', or '%' (based on body text leading), or a specific amount in 'pt'. Leave blank to use a default of the body text leading.") + Environment.NewLine + tPt;
            hints["ppCenteredChapterHeading"] = Localizer.Str("Check to align chapter or Psalm headings centered within the body column. Un-check to align left (or right for right-to-left layouts).");
            hints["ppSpacingTitleHeadingChapterMarginTop"] = Localizer.Str("Enter the amount of space to add before chapter or Psalm headings. Use units of a fraction (e.g. 3/4), 'em', 'line', or '%' (based on body text leading), or a specific amount in mm or 'pt'. Leave blank to use a calculated amount based on the body text leading.") + Environment.NewLine + tPt;
            hints["ppSpacingTitleHeadingChapterMarginBottom"] = Localizer.Str("Enter the amount of space to add after chapter or Psalm headings. Use units of a fraction (e.g. 3/4), 'em', 'line', or '%' (based on body text leading), or a specific amount in mm or 'pt'. Leave blank to use a calculated amount based on the body text leading.") + Environment.NewLine + tPt;
            hints["ppVerseFontStyle"] = Localizer.Str("Select the font style to use for verse numbers. The menu lists only styles provided by the selected body font, plus options for generating '+Fake' styles for Bold and Italic if these styles do not appear to exist in the font family.");
            hints["ppVerseFormatRaised"] = Localizer.Str("Check to format verse numbers in smaller text, with a positive baseline shift. Leave unchecked to format verse numbers in full size body text.");
            hints["ppVerseNumberScriptName"] = Localizer.Str("Select a script/numbering system to be used for verse numbers.");
            hints["ppMarginalVerses"] = Localizer.Str("Check to show verse numbers in the margin.");
            hints["ppMarginalVersesLocation"] = Localizer.Str("Select where marginal verse numbers should appear in relation to the body column(s). For a 1 column page, 'outside' and 'inside' refers the outside or inner spine margins for the entire page spread. For a 2 column page 'outside' and 'inside' refers to the outside margin or the gutter between columns.");
            hints["ppMarginalVersesOffset"] = Localizer.Str("Enter the amount of space between the verse number and the edge of the body column.") + Environment.NewLine + tMm;
            hints["ppMarginalVersesToShow"] = Localizer.Str("Select which verse numbers to show in the margins. If you select 'Only those in the middle...', the verse numbers at the start of a paragraph will remain untouched.");
            hints["ppMarginalVersesHideInBody"] = Localizer.Str("Check to hide the verse numbers in the body. Un-check to to show verse numbers in both the margin as well as in the body.");
            hints["ppMarginalVersesTextMarker"] = Localizer.Str("If you hide verse numbers in the body, you may want to show a marker in their place. Enter the marker here. The marker will not be displayed when a paragraph begins with a verse number.");
            hints["ppMarginalVersesPoetryMarkers"] = Localizer.Str("If you are showing markers, you can specify how these are handled within poetry. Select whether to show markers for all verses in poetry, or to only show markers in the middle of a poetic line.");
            hints["ppTitleMainFontName"] = Localizer.Str("Select the font family to use for main titles. The menu lists fonts recognized by InDesign, which may not include all fonts installed on your system.");
            hints["ppTitleMainStyle"] = Localizer.Str("Select the font style to use for main titles. The menu lists only styles provided by the selected main title font.");
            hints["ppTitleMainSize"] = Localizer.Str("Enter the size of the font to use for main titles. Leave blank to use a default based on the body text font size.") + Environment.NewLine + tPt;
            hints["ppFontTitleMajorSectionFontName"] = Localizer.Str("Select the font family to use for major section headings. The menu lists fonts recognized by InDesign, which may not include all fonts installed on your system.");
            hints["ppFontTitleMajorSectionStyle"] = Localizer.Str("Select the font style to use for major section headings. The menu lists only styles provided by the selected major section heading font, plus options for generating '+Fake' styles for Bold and Italic if these styles do not appear to exist in the font family.");
            hints["ppAlignTitleMajorSection"] = Localizer.Str("Check to align major section headings centered within the body column. Un-check to align left (or right for right-to-left layouts).");
            hints["ppFontTitleMajorSectionSize"] = Localizer.Str("Enter the size of the font to use for major section headings. Leave blank to use a default based on the body text font size.") + Environment.NewLine + tPt;
            hints["ppSpacingTitleMajorSectionInterline"] = Localizer.Str("Enter the amount of leading (line spacing) to use for major section headings. Use units of a fraction (e.g. 3/4), 'em', 'line', or '%' (based on body text leading), or a specific amount in 'pt'. Leave blank to use a default of the body text leading.") + Environment.NewLine + tPt;
            hints["ppSpacingTitleMajorSectionMarginTop"] = Localizer.Str("Enter the amount of space to add before major section headings. Leave blank to use a calculated amount based on the body text leading.") + Environment.NewLine + tPt;
            hints["ppSpacingTitleMajorSectionMarginBottom"] = Localizer.Str("Enter the amount of space to add after major section headings. Leave blank to use a calculated amount based on the body text leading.") + Environment.NewLine + tPt;
            hints["ppFontTitleMajorSectionReferenceStyle"] = Localizer.Str("Select the font style to use for major section scope references. The menu lists styles provided by the selected font family, plus options for generating '+Fake' styles for Bold and Italic if these styles do not appear to be available in the font.");
            hints["ppFontTitleMajorSectionReferenceSize"] = Localizer.Str("Enter the size of the font to use for major section headings. Leave blank to use a default based on the body text font size.") + Environment.NewLine + tPt;
            hints["ppFontTitleSectionFontName"] = Localizer.Str("Select the font family to use for section headings. The menu lists fonts recognized by InDesign, which may not include all fonts installed on your system.");
            hints["ppFontTitleSectionStyle"] = Localizer.Str("Select the font style to use for section headings. The menu lists only styles provided by the selected major section heading font, plus options for generating '+Fake' styles for Bold and Italic if these styles do not appear to exist in the font family.");
            hints["ppAlignTitleSection"] = Localizer.Str("Check to align section headings centered within the body column. Un-check to align left (or right for right-to-left layouts).");
            hints["ppFontTitleSectionSize"] = Localizer.Str("Enter the size of the font to use for section headings. Leave blank to use a default based on the body text font size.") + Environment.NewLine + tPt;
            hints["ppSpacingTitleSectionInterline"] = Localizer.Str("Enter the amount of leading (line spacing) to use for section headings. Use units of a fraction (e.g. 3/4), 'em', 'line', or '%' (based on body text leading), or a specific amount in 'pt'. Leave blank to use a default of the body text leading.") + Environment.NewLine + tPt;
            hints["ppSpacingTitleSectionMarginTop"] = Localizer.Str("Enter the amount of space to add before section headings. Leave blank to use a calculated amount based on the body text leading.") + Environment.NewLine + tPt;
            hints["ppSpacingTitleSectionMarginBottom"] = Localizer.Str("Enter the amount of space to add after section headings. Leave blank to use a calculated amount based on the body text leading.") + Environment.NewLine + tPt;
            hints["ppFontTitleSectionReferenceStyle"] = Localizer.Str("Select the font style to use for section scope or parallel references. The menu lists styles provided by the selected font family, plus options for generating '+Fake' styles for Bold and Italic if these styles do not appear to be available in the font.");
            hints["ppFontTitleSectionReferenceSize"] = Localizer.Str("Enter the size of the font to use for section headings. Leave blank to use a default based on the body text font size.") + Environment.NewLine + tPt;
            hints["ppFontTitleSubSectionFontName"] = Localizer.Str("Select the font family to use for minor section headings. The menu lists fonts recognized by InDesign, which may not include all fonts installed on your system.");
            hints["ppFontTitleSubSectionStyle"] = Localizer.Str("Select the font style to use for minor section headings. The menu lists only styles provided by the selected major section heading font, plus options for generating '+Fake' styles for Bold and Italic if these styles do not appear to exist in the font family.");
            hints["ppAlignTitleSubSection"] = Localizer.Str("Check to align minor section headings centered within the body column. Un-check to align left (or right for right-to-left layouts).");
            hints["ppFontTitleSubSectionSize"] = Localizer.Str("Enter the size of the font to use for minor section headings. Leave blank to use a default based on the body text font size.") + Environment.NewLine + tPt;
            hints["ppSpacingTitleSubSectionInterline"] = Localizer.Str("Enter the amount of leading (line spacing) to use for minor section headings. Use units of a fraction (e.g. 3/4), 'em', 'line', or '%' (based on body text leading), or a specific amount in 'pt'. Leave blank to use a default of the body text leading.") + Environment.NewLine + tPt;
            hints["ppSpacingTitleSubSectionMarginTop"] = Localizer.Str("Enter the amount of space to add before minor section headings. Leave blank to use a calculated amount based on the body text leading.") + Environment.NewLine + tPt;
            hints["ppSpacingTitleSubSectionMarginBottom"] = Localizer.Str("Enter the amount of space to add after minor section headings. Leave blank to use a calculated amount based on the body text leading.") + Environment.NewLine + tPt;
            hints["ppFontTitleSubSectionReferenceStyle"] = Localizer.Str("Select the font style to use for minor section scope or parallel references. The menu lists styles provided by the selected font family, plus options for generating '+Fake' styles for Bold and Italic if these styles do not appear to be available in the font.");
            hints["ppFontTitleSubSectionReferenceSize"] = Localizer.Str("Enter the size of the font to use for minor section headings. Leave blank to use a default based on the body text font size.") + Environment.NewLine + tPt;
            hints["ppPreserveSpaceBefore"] = Localizer.Str("InDesign normally omits space applied by a style before a paragraph, when the paragraph occurs at the top of a text column. This behavior can interfere with maintaining alignment of the body text with the baseline grid.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Check to preserve the space before headings even when the heading occurs at the top of a column. This is done by adding an additional 'hidden' paragraph before headings called 'enableColTopExtraSpace'. The style for this paragraph is configured with 0pt leading (no height), and also to Keep with Next: 1 lines. The result is that headings do not appear to InDesign to occur at the top of a column.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Un-check to apply an alternate approach to maintaining alignment of the body text with the baseline grid. This approach applies a full line of 'space before' headings, plus a baseline shift equal to the amount of 'space after' configured for the heading. The actual 'space after' amount for the heading is set to zero. This configuration maintains alignment of the body text with the baseline grid without preserving the space above headings when they occur at the top of a column.");
            // A "pp" spec with no entry in this dictionary gets the fallback text from
            // GetHelpMessage rather than an error.
            hints["ppTypesetFNotes"] = Localizer.Str("Check to include footnotes in the layout. Un-check to suppress the footnotes.");
            hints["ppFNoteCallerSequence"] = Localizer.Str("Enter a sequence of callers to be used for footnotes, separated by spaces. Enter a single character only, if desired. The initial default list displayed is taken from the Paratext project's Language Settings.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("If the Callers list field is emptied, PA re-reads the default list again from the Paratext project.");
            hints["ppFNoteNumbering"] = Localizer.Str("Select whether footnote callers are visible in the text and when the caller sequence should restart:") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Default - Use the caller configuration specified in the source USFM text. If the source text specifies '+' for callers, characters in the caller sequence restart at the beginning of each book, and within a book at the end of the sequence. If the source text specifies '-' for callers, callers are not displayed.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("The remaining options override the caller configuration specified in the source USFM text.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Restart by Book - Display callers. Restart at the beginning of each book, and within a book at the end of the sequence.") + Environment.NewLine + 
                Localizer.Str("Restart by Chapter - Display callers. Restart by book, and at each new chapter.") + Environment.NewLine + 
                Localizer.Str("Restart by Page - Display callers. Restart by book, and at each new page.") + Environment.NewLine + 
                Localizer.Str("Hide Callers - Callers are not displayed.");
            // "FNoteCallerStyle" and the similar keys for cross references, glossary words and
            // extended footnotes are group labels without a "pp" prefix.
            hints["FNoteCallerStyle"] = Localizer.Str("Select the font family and font style for footnote callers.");
            hints["ppFNoteCallerFontName"] = Localizer.Str("Select the font family to use for footnote callers. The menu lists fonts recognized by InDesign, which may not include all fonts installed on your system.");
            hints["ppFNoteCallerFontStyle"] = Localizer.Str("Select the font style to use for footnote callers. The menu lists only styles provided by the selected caller font family, plus options for generating '+Fake' styles for Bold and Italic if these styles do not appear to be available in the font.");
            hints["ppHideFNoteCallee"] = Localizer.Str("Check to hide footnote 'callees' in the note frame.");
            hints["ppFNoteIncludeReference"] = Localizer.Str("Check to display the origin reference at the beginning of each footnote (after the caller). Un-check to hide the origin reference.")
                + Environment.NewLine + Environment.NewLine + Localizer.Str("Enabling this option will work only if the project text already includes footnote references. Paratext provides a utility which can insert footnote references into a project, if they are missing. Search for 'insert missing origin references' in Paratext Help.");
            hints["ppNoteOnNewline"] = Localizer.Str("Check to begin each footnote on a new line. Un-check to have each footnote start directly after the previous one, separated by additional whitespace.");
            hints["ppCJKNoteStyle"] = Localizer.Str("Select the footnote style to use with a CJK layout. This setting only applies to CJK layouts, when the InDesign CJK feature set is enabled.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("'Inline' typesets footnotes inline within the body text using two half-height lines. 'Bottom' typesets footnotes at the bottom of the page.");
            hints["ppTypesetXRefs"] = Localizer.Str("Check to include cross references in the layout. Un-check to suppress the cross references.");
            hints["ppXRefUseFNoteSequence"] = Localizer.Str("Check to apply the caller sequence defined for footnotes, also to cross references.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("This setting has no effect if callers are not indicated in the USFM text for cross references (and a Restart override option has not been selected for the cross reference Caller Display).");
            hints["ppXRefCallerSequence"] = Localizer.Str("Enter a sequence of callers to be used for cross references, separated by spaces. Enter a single character only, if desired. The initial default list displayed is taken from the Paratext project's Language Settings.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("If the Callers list field is emptied, PA re-reads the default list again from the Paratext project.");
            hints["ppXRefNumbering"] = Localizer.Str("Select whether cross reference callers are visible in the text and when the caller sequence should restart:") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Default - Use the caller configuration specified in the source USFM text. If the source text specifies '+' for callers, characters in the caller sequence restart at the beginning of each book, and within a book at the end of the sequence. If the source text specifies '-' for callers, callers are not displayed.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("The remaining options override the caller configuration specified in the source USFM text.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Restart by Book - Display callers. Restart at the beginning of each book, and within a book at the end of the sequence.") + Environment.NewLine + 
                Localizer.Str("Restart by Chapter - Display callers. Restart by book, and at each new chapter.") + Environment.NewLine + 
                Localizer.Str("Restart by Page - Display callers. Restart by book, and at each new page.") + Environment.NewLine + 
                Localizer.Str("Hide Callers - Callers are not displayed.");
            hints["XRefCallerStyle"] = Localizer.Str("Select the font family and font style for cross reference callers.");
            hints["ppXRefCallerFontName"] = Localizer.Str("Select the font family to use for cross reference callers. The menu lists fonts recognized by InDesign, which may not include all fonts installed on your system.");
            hints["ppXRefCallerFontStyle"] = Localizer.Str("Select the font style to use for cross reference callers. The menu lists only styles provided by the selected caller font family, plus options for generating '+Fake' styles for Bold and Italic if these styles do not appear to be available in the font.");
            hints["ppHideXRefCallee"] = Localizer.Str("Check to hide cross reference 'callees' in the note frame.");
            hints["ppXRefOnNewline"] = Localizer.Str("Check to begin each cross reference on a new line. Un-check to have each cross reference start directly after the previous one, separated by additional whitespace.");
            hints["ppMergeFNotesAndXRefs"] = Localizer.Str("Check to merge the footnotes and cross references into one collection, mixed together in the order that they occur in the body text. Un-check to typeset footnotes and cross references as separate collections within the note frame.");
            hints["ppNoteFrameStyle"] = Localizer.Str("Select the column layout for the footnote and cross reference texts.") + Environment.NewLine + Environment.NewLine +
                Localizer.Str("The option to Merge Footnotes and Cross References determines whether footnotes and cross references are typeset as separate collections within the note frame, or merged together. If footnotes and cross references are not merged, then all the footnotes will be typeset first.");
            hints["ppNoteFrameGutterWidth"] = Localizer.Str("If you selected a note frame layout with 2 columns, enter the amount of space between the columns.") + Environment.NewLine + tMm;
            hints["ppNoteGutterRule"] = Localizer.Str("Check to generate a vertical rule in the gutter between note text columns.");
            hints["ppNoteRule"] = Localizer.Str("Check to draw a horizontal separation line between the body text and the notes.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("The format of the rule (length, weight, color, offset from the note text etc.) can be changed by editing the properties of the 'note frame rule' paragraph style within a generated InDesign document.");
            hints["ppSpaceBetweenFNoteAndXRef"] = Localizer.Str("Check to add one full empty line between footnotes and cross references. A paragraph styled named 'f_x_padding' is applied to this line, which can be used to adjust its height.");
            hints["ppGlossaryCaller"] = Localizer.Str("Enter a character to display before marked glossary words. If you would like to surround words, enter an appropriate pair of characters in the Before and After fields.");
            hints["ppGlossaryCallerAfter"] = Localizer.Str("Enter a character to display after marked glossary words. If you would like to surround words, enter an appropriate pair of characters in the Before and After fields.");
            hints["GlossaryCallerStyle"] = Localizer.Str("Select the font family and font style for glossary word callers.");
            hints["ppGlossaryCallerFontName"] = Localizer.Str("Select the font family to use for glossary word callers. The menu lists fonts recognized by InDesign, which may not include all fonts installed on your system.");
            hints["ppGlossaryCallerFontStyle"] = Localizer.Str("Select the font style to use for glossary word callers. The menu lists only styles provided by the selected caller font family, plus options for generating '+Fake' styles for Bold and Italic if these styles do not appear to be available in the font.");
            hints["ppEFNoteCallerSequence"] = Localizer.Str("Enter a sequence of callers to be used for extended footnotes, separated by spaces. Enter a single character only, if desired. The initial default list displayed is taken from the Paratext project's Language Settings.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("If the Callers list field is emptied, PA re-reads the default list again from the Paratext project.");
            hints["ppEFNoteNumbering"] = Localizer.Str("Select whether extended footnote callers are visible in the text and when the caller sequence should restart:") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Default - Use the caller configuration specified in the source USFM text. If the source text specifies '+' for callers, characters in the caller sequence restart at the beginning of each book, and within a book at the end of the sequence. If the source text specifies '-' for callers, callers are not displayed.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("The remaining options override the caller configuration specified in the source USFM text.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Restart by Book - Display callers. Restart at the beginning of each book, and within a book at the end of the sequence.") + Environment.NewLine + 
                Localizer.Str("Restart by Chapter - Display callers. Restart by book, and at each new chapter.") + Environment.NewLine + 
                Localizer.Str("Restart by Page - Display callers. Restart by book, and at each new page.") + Environment.NewLine + 
                Localizer.Str("Hide Callers - Callers are not displayed.");
            hints["EFNoteCallerStyle"] = Localizer.Str("Select the font family and font style for extended footnote callers.");
            hints["ppEFNoteCallerFontName"] = Localizer.Str("Select the font family to use for extended footnote callers. The menu lists fonts recognized by InDesign, which may not include all fonts installed on your system.");
            hints["ppEFNoteCallerFontStyle"] = Localizer.Str("Select the font style to use for extended footnote callers. The menu lists only styles provided by the selected caller font family, plus options for generating '+Fake' styles for Bold and Italic if these styles do not appear to be available in the font.");
            hints["ppHideEFNoteCallee"] = Localizer.Str("Check to hide extended footnote 'callees' in the note frame.");
            hints["ppEFNoteIncludeReference"] = Localizer.Str("Check to display the origin reference at the beginning of each extended footnote (after the caller). Un-check to hide the origin reference.")
                + Environment.NewLine + Environment.NewLine + Localizer.Str("Enabling this option will only work if the project text already includes footnote references. Paratext provides a utility which can insert footnote references into a project, if they are missing. Search for 'insert missing origin references' in Paratext Help.");
            // The category keys here have no "pp" prefix and are found only by their exact names.
            hints["CatName"] = Localizer.Str("A list of the categories specified by '\\cat ...\\cat*' markers found in the project text.");
            hints["CatStyles"] = Localizer.Str("Check to apply a unique set of InDesign object, paragraph, and character styles to the content for this category. The names of these styles will include the text for the category name.");
            hints["ImagePlacement"] = Localizer.Str("Select an option for inserting an image into the document whenever this noted category is encountered.")
                + Environment.NewLine + Environment.NewLine + Localizer.Str("Select 'Above Note' to anchor the image to the line above the start of the note/sidebar. Select 'Inline' to anchor the image to the start of the note/sidebar on the same line. Select 'Frame' to anchor the image to the top+left corner of the frame containing the note/sidebar (top+right for RTL layouts). Select 'Page' to anchor the image to the top+left edge of the page containing the note/sidebar (top+right for RTL layouts).");
            hints["CatImage"] = Localizer.Str("Click and browse to select the image to be applied to this category.");
            // The rule stated in this text is the one the Squash case in ComplexValidations
            // enforces; a value equal to Desired passes.
            hints["ppSpacingWordSquash"] = Localizer.Str("Enter the minimum size for spaces between words when justifying lines of text, specified as a percentage of a regular space. This must be less than or equal to Desired.")
                + Environment.NewLine + Localizer.Str("Default: 90%");
            hints["ppSpacingWordBasic"] = Localizer.Str("Enter the preferred size for the space between words, specified as a percentage of the regular size of a space within the selected font.")
                + Environment.NewLine + Localizer.Str("Default: 100% (a regular space)");
            // Enforced by the Stretch case in ComplexValidations; a value equal to Desired passes.
            hints["ppSpacingWordStretch"] = Localizer.Str("Enter the maximum size for spaces between words when justifying lines of text, specified as a percentage of a regular space. This must be more than or equal to Desired.")
                + Environment.NewLine + Localizer.Str("Default: 125%");
            // With the default values the comparison is -5 against 0, and -5 is not greater than
            // 0, so the default letter squash passes.
            hints["ppSpacingLetterSquash"] = Localizer.Str("Enter the amount which the distance between letters can be reduced when justifying lines of text, specified as a percentage of a space. This must be less than or equal to Desired.")
                + Environment.NewLine + Localizer.Str("Default: -5%");
            hints["ppSpacingLetterBasic"] = Localizer.Str("Enter the preferred size for the distance between letters within words, specified as a percentage of a space.")
                + Environment.NewLine + Localizer.Str("Default: 0% (no space is added between letters)");
            // With the default values, 5 against 0 passes the stretch rule because 5 is not less
            // than 0.
            hints["ppSpacingLetterStretch"] = Localizer.Str("Enter the amount which the distance between letters can be expanded when justifying lines of text, specified as a percentage of a space. This must be more than or equal to Desired.")
                + Environment.NewLine + Localizer.Str("Default: 5%");
            // The defaults 97 and 100 satisfy the squash rule, and 103 on the stretch side
            // satisfies its rule as well.
            hints["ppSpacingGlyphScaleSquash"] = Localizer.Str("Enter the minimum size for the width of glyphs, specified as a percentage. This must be less than or equal to Desired.")
                + Environment.NewLine + Localizer.Str("Default: 97%");
            hints["ppSpacingGlyphScaleBasic"] = Localizer.Str("Enter the preferred size for the width of glyphs, specified as a percentage of the normal width of a glyph.")
                + Environment.NewLine + Localizer.Str("Default: 100%");
            hints["ppSpacingGlyphScaleStretch"] = Localizer.Str("Enter the maximum size for the width of glyphs, specified as a percentage. This must be more than or equal to Desired.")
                + Environment.NewLine + Localizer.Str("Default: 103%");
            hints["ppKern"] = Localizer.Str("Kerning is the process of adjusting the distance between pairs of characters in order to achieve a more visually pleasing result. Select 'Optical' to allow InDesign to adjust character kerning based on an analysis of their shapes. Select 'Metrics' to apply the kerning pair instructions defined in the font.");
            hints["ppParJustify"] = Localizer.Str("Check for justified paragraphs. Un-check for ragged right paragraphs. Some paragraph elements are never justified (e.g. headings, poetic lines).");
            hints["ppHyphenation"] = Localizer.Str("Select the method to use for hyphenation, or 'No hyphenation'.") + Environment.NewLine + Environment.NewLine +
                Localizer.Str("'InDesign - selected language hyphenation' enables hyphenation for relevant paragraph styles, using the hyphenation support provided by InDesign for the selected language (selection at top right of this tab).") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("'Paratext - hyphenatedWords.txt' uses the word breaking locations and break character defined in hyphenatedWords.txt to insert acceptable break locations throughout the text, in specified paragraphs.") + Environment.NewLine + Environment.NewLine + Localizer.Str("See the topic on 'Hyphenation and Justification' in the User Manual.");
            // Whether such an integer setting is checked by ValidateNumber and ValidateMinMax
            // depends on its type in the configuration resource.
            hints["ppHyphenateWordsWithAtLeast"] = Localizer.Str("Enter the minimum number of characters in a word before it will be considered for hyphenation.");
            hints["ppHyphenateAfterFirst"] = Localizer.Str("Enter the minimum number of characters which must occur at the beginning of a word before it can be broken by a hyphen.") + Environment.NewLine + Environment.NewLine +
                Localizer.Str("For example: by specifying 3, aromatic might be hyphenated as aro-matic, but never ar-omatic.");
            hints["ppHyphenateBeforeLast"] = Localizer.Str("Enter the minimum number of characters which must occur at the end of a word before it can be broken by a hyphen.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("For example: by specifying 3, aromatic might be hyphenated as aroma-tic, but never aromat-ic.");
            // Because zero has a meaning for this setting, the spec's PermitZero flag decides
            // whether ValidateNumber accepts "0".
            hints["ppHyphenLimit"] = Localizer.Str("Enter the maximum number of hyphens that can appear on consecutive lines. Zero means unlimited hyphens.");
            hints["ppHyphenationZone"] = Localizer.Str("This option applies only when using the Single-line Composer with non-justified text. Specify the amount of white space which can occur at the end of a line of non-justified text before hyphenation is allowed.");
            hints["ppHyphenateCapitalizedWords"] = Localizer.Str("Check to allow capitalized words to be hyphenated.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Note! Enabling this option has no effect when using hyphenatedWords.txt");
            hints["ppHyphenateLastWord"] = Localizer.Str("Check to allow the last word in a paragraph to be hyphenated (discouraged for most texts).");
            hints["ppHyphenateAcrossColumns"] = Localizer.Str("Check to allow words to be hyphenated across a column, frame, or page boundary (discouraged for most texts).");
            hints["ppIgnoreUnapprovedHyphenation"] = Localizer.Str("Check to only add optional break characters into the text at locations specified by words with approved hyphenation.");
            hints["ppLanguage"] = Localizer.Str("The languages displayed in this menu are those supported by recent versions of InDesign. Selecting a language results in configuration of the Advanced Character Formats > Language setting for the paragraph style named 'default' in generated InDesign documents. This setting is inherited by other styles which are based on 'default'.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("The language setting in InDesign impacts how hyphenation and spell checking operate, if they are enabled. It also affects how the shaping and presentation of the text occurs for some scripts. If the language you are typesetting is not in the list, you may want to select a major language which uses the same writing system.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Select the language to enable support for in InDesign. Selecting 'Other' results in 'no language' being set in the 'default' style.");
            hints["ppNRComposer"] = Localizer.Str("Within InDesign, the 'paragraph composer' manages the process of collecting words into lines of text, and composing lines of text into complete paragraphs. The paragraph composer evaluates possible line-breaks, and selects ones which conform to the current paragraph's word and letter spacing options. Paragraph composers also include software which performs 'text shaping', which is a process of evaluating a sequence of characters and composing them into a proper visual presentation for output on the screen or in print.") + Environment.NewLine + Environment.NewLine +
                Localizer.Str("Select 'Adobe Paragraph Composer' (default) to use the standard multi-line composer shipped with Adobe InDesign. This composer optimizes the selection of line breaks in order to create more even text spacing for the whole paragraph. Select 'Adobe Single-line Composer' to use a composer where line breaks and text spacing amounts are considered only once, one line at a time.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("If your project used a complex writing system, select 'Adobe World-Ready Paragraph Composer' or 'Adobe World-Ready Single-line Composer'. A 'World-Ready' composer option should also be selected when typesetting languages using Latin script which have multiple levels of stacked diacritics.");
            hints["ppHarfBuzz"] = Localizer.Str("The World Ready Composers in InDesign 2020 or newer use a text shaping engine called HarfBuzz for supporting some languages and scripts (notably Thai, Burmese, Lao, Khmer, and Sinhala). It is enabled and used by default for these languages. Some additional languages and their associated fonts have also been found to render correctly only when HarfBuzz is enabled.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Check to enable HarfBuzz in InDesign for this job. This option is only available if one of the World Ready Composers is selected. It is not recommended to enable HarfBuzz if it is not strictly required for correct rendering.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Enabling HarfBuzz is an application wide setting. Once enabled in InDesign, it is used anytime a World Ready Composer is used. PA tries to enable and disable HarfBuzz in InDesign for each job according to the setting of this option.");
            hints["ppOMA"] = Localizer.Str("Optical Margin Alignment subtly outdents the position of some punctuation marks (periods, commas, quotation marks, dashes/hyphens etc.) and the edges of serifs or the angled stems of particular letters (such as 'A', 'V', 'W') so that a very small amount of these characters hangs within the margins area. In some cases, this can help the type at the margin edge to appear more visually aligned.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Check to enable Optical Margin Alignment.");
            hints["ppDisable1stParaIndent"] = Localizer.Str("Check to disable the 1st line indent in paragraphs immediately following section headings.");
            // ppPageBinding values are tested only by prefix, "Right" or "Left", and only when the
            // region starts with "Middle".
            hints["ppPageBinding"] = Localizer.Str("Select 'Right to Left' or 'Left to Right' page binding. This setting specifies the overall orientation of the book. It affects the position of the book spine and the first page of a document (whether the book is opened with the spine to the left or the right of the first page) and the column order on each page (whether the first column on the page is on the right or left side).");
            hints["ppCharacterDirection"] = Localizer.Str("When left-to-right (LTR) text is mixed with right-to-left (RTL) text in the same paragraph, each section of text should be written in its proper direction. This is known as 'bi-directional' text.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Select 'Default' (recommended) to let InDesign handle bi-directional text, automatically switching direction as required by the type of text encountered. Select 'Left to Right' or 'Right to Left' to explicitly define the direction for non-Arabic/Hebrew text.");
            hints["ppParagraphJustification"] = Localizer.Str("Select the method to use for paragraph justification. The configuration of this parameter is only significant if justifying paragraphs.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Select 'Naskh' to apply Naskh justification style rules, 'Arabic' to use a legacy InDesign algorithm, or 'Standard' to use the current word and letter spacing parameters for creating justified paragraphs (with no kashida insertion).");
            hints["ppKashidas"] = Localizer.Str("Kashida is a typographic effect used in some cursive scripts which justifies lines of text by elongating certain characters.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Check to allow application of kashidas when justifying lines of Arabic script text.");
            hints["ppDiacriticPositioning"] = Localizer.Str("Select how vowels and diacritics should be positioned.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("If you are using an OpenType font for your typesetting job, you will normally select 'OpenType' to apply the diacritic positions specified by the font developer. InDesign can also apply its own algorithm for positioning the diacritics. In this mode, you control the nearness of diacritics to base characters by selecting 'Loose', 'Normal', or 'Tight'. Select 'None' to disable diacritic positioning.");
            hints["ppHindiDigits"] = Localizer.Str("Select a numbering system to be used for displaying digits in the text.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Selecting 'Default' indicates that InDesign will use numbers for the same script and language as that of the context in which the numbers occur. 'Arabic' refers to 'European (Western Arabic)' digits.") + Environment.NewLine + Environment.NewLine + 
                Localizer.Str("Support for an alternate numbering system is also implemented by Publishing Assistant for chapter, verse, and page numbers. The Digits selection here for InDesign ME is enabled directly within the InDesign paragraph and character style settings. Either method for supporting an alternate numbering system can work, but they should not be used together.");
            hints["HeaderLP"] = Localizer.Str("Select or enter the content for each position for the left page running header (Outside, Center, Inside).");
            hints["ppHeaderOutsideLP"] = Localizer.Str("Select the header content for the left page outside position. Customize the header content by entering text and 'content codes'. See the User Manual for details on content codes.");
            hints["ppHeaderCenterLP"] = Localizer.Str("Select the header content for the left page center position. Customize the header content by entering text and 'content codes'. See the User Manual for details on content codes.");
            hints["ppHeaderInsideLP"] = Localizer.Str("Select the header content for the left page inside position. Customize the header content by entering text and 'content codes'. See the User Manual for details on content codes.");
            hints["HeaderRP"] = Localizer.Str("Select or enter the content for each position for the right page running header (Inside, Center, Outside).");
            hints["ppHeaderInsideRP"] = Localizer.Str("Select the header content for the right page inside position. Customize the header content by entering text and 'content codes'. See the User Manual for details on content codes.");
            hints["ppHeaderCenterRP"] = Localizer.Str("Select the header content for the right page center position. Customize the header content by entering text and 'content codes'. See the User Manual for details on content codes.");
            hints["ppHeaderOutsideRP"] = Localizer.Str("Select the header content for the right page outside position. Customize the header content by entering text and 'content codes'. See the User Manual for details on content codes.");
            hints["Footer"] = Localizer.Str("Select or enter the content for each position for the running footer (Inside, Center, Outside).");
            hints["ppFooterInside"] = Localizer.Str("Select the footer content for the inside position. Customize the footer content by entering text and 'content codes'. See the User Manual for details on content codes.");
            hints["ppFooterCenter"] = Localizer.Str("Select the footer content for the center position. Customize the footer content by entering text and 'content codes'. See the User Manual for details on content codes.");
            hints["ppFooterOutside"] = Localizer.Str("Select the footer content for the outside position. Customize the footer content by entering text and 'content codes'. See the User Manual for details on content codes.");
            hints["ppRunningHeaderChapterVerseSeparator"] = Localizer.Str("Enter the separator to be used between chapter and verse in header references. This is usually a colon ':' or a period '.'. The default is taken from the Paratext Scripture Reference Settings for the project.");
            hints["ppRunningHeaderConsecutiveSeparator"] = Localizer.Str("Enter the separator to be used between consecutive references. Enter 'emdash', or 'endash' or 'figurespace' or the actual character you want to use. This is normally a comma + figurespace.");
            hints["ppRunningHeaderNonConsecutiveSeparator"] = Localizer.Str("Enter the separator to be used between non-consecutive references that include a chapter range. Eg. MAT 3--4 or MAT 3.23--4.16. Enter 'emdash', or 'endash' or 'figurespace' or the actual character you want to use. This is commonly an endash.");
            hints["ppRunningHeaderNonConsecutiveSeparatorVerseOnly"] = Localizer.Str("Enter the separator to be used between non-consecutive references that do not include a chapter range. Eg. MAT 3.5-23. Enter 'emdash', or 'endash' or 'figurespace' or the actual character you want to use. This is commonly a short dash (hyphen).");
            hints["ppHeaderReferenceHandling"] = Localizer.Str("Select what reference should appear in the header when the initial text on the page is the end of a verse that began on a previous page.");
            hints["ppPageNumberScriptName"] = Localizer.Str("Select a script/numbering system to be used for page numbers.");
            hints["ppFirstPageHeaders"] = Localizer.Str("Select the content to show for headers and footers on the first page of a document.");
            hints["BodyFonts"] = Localizer.Str("Select the font family and font style to use whenever a generic 'Italic', 'Bold', or 'Bold Italic' style is specified in various InDesign styles used in body text.");
            hints["ppItalicFontName"] = Localizer.Str("Select the font family to use whenever a generic 'Italic' style is specified in other job specifications or InDesign styles for body text.");
            hints["ppItalicFaceName"] = Localizer.Str("Select the font style to use for 'Italic' body text. The menu lists only styles provided by the selected Italic font, plus options for generating a '+Fake' style for Italic if this style does not appear to exist in the selected font family.");
            hints["ppItalicFakeBase"] = Localizer.Str("Select the font style to use as the base to which weight or skew are applied when generating the fake Italic font style.");
            // The per mille suffix is appended to each FakeWeight text and the degree suffix to
            // each FakeSkew text.
            hints["ppItalicFakeWeight"] = Localizer.Str("Enter the weight of the outline stroke to apply to the Character Color setting for generating the fake font style, specified as a fraction of 1000 (‰) of the font size. Leave blank to use a default of '0 ‰' for this Italic style.") + Environment.NewLine + tPermiYuen;
            hints["ppItalicFakeSkew"] = Localizer.Str("Enter the amount of skew to apply to the Advanced Character Formats > Skew setting for generating the fake font style, specified in degrees (°). Leave blank to use a default of '10°' for this Italic style.") + Environment.NewLine + tDegree;
            hints["ppBoldFontName"] = Localizer.Str("Select the font family to use whenever a generic 'Bold' style is specified in other job specifications or InDesign styles for body text.");
            hints["ppBoldFaceName"] = Localizer.Str("Select the font style to use for 'Bold' body text. The menu lists only styles provided by the selected Bold font, plus options for generating a '+Fake' style for Bold if this style does not appear to exist in the selected font family.");
            hints["ppBoldFakeBase"] = Localizer.Str("Select the font style to use as the base to which weight or skew are applied when generating the fake Bold font style.");
            hints["ppBoldFakeWeight"] = Localizer.Str("Enter the weight of the outline stroke to apply to the Character Color setting for generating the fake font style, specified as a fraction of 1000 (‰) of the font size. Leave blank to use a default of '10 ‰' for this Bold style.") + Environment.NewLine + tPermiYuen;
            hints["ppBoldFakeSkew"] = Localizer.Str("Enter the amount of skew to apply to the Advanced Character Formats > Skew setting for generating the fake font style, specified in degrees (°). Leave blank to use a default of '0°' for this Bold style.") + Environment.NewLine + tDegree;
            hints["ppBoldItalicFontName"] = Localizer.Str("Select the font family to use whenever a generic 'Bold Italic' style is specified in other job specifications or InDesign styles for body text.");
            hints["ppBoldItalicFaceName"] = Localizer.Str("Select the font style to use for 'Bold Italic' body text. The menu lists only styles provided by the selected Bold Italic font, plus options for generating a '+Fake' style for Bold Italic if this style does not appear to exist in the selected font family.");
            hints["ppBoldItalicFakeBase"] = Localizer.Str("Select the font style to use as the base to which weight or skew are applied when generating the fake Bold Italic font style.");
            hints["ppBoldItalicFakeWeight"] = Localizer.Str("Enter the weight of the outline stroke to apply to the Character Color setting for generating the fake font style, specified as a fraction of 1000 (‰) of the font size. Leave blank to use a default of '10 ‰' for this Bold Italic style.") + Environment.NewLine + tPermiYuen;
            hints["ppBoldItalicFakeSkew"] = Localizer.Str("Enter the amount of skew to apply to the Advanced Character Formats > Skew setting for generating the fake font style, specified in degrees (°). Leave blank to use a default of '10°' for this Bold Italic style.") + Environment.NewLine + tDegree;
            hints["NotesFonts"] = Localizer.Str("Select the font family and font style to use whenever a generic 'Italic', or 'Bold' style is specified in various InDesign styles used in notes text.");
            hints["ppItalicFontNameNotes"] = Localizer.Str("Select the font family to use whenever a generic 'Italic' style is specified in other job specifications or InDesign styles for notes text.");
            hints["ppItalicFaceNameNotes"] = Localizer.Str("Select the font style to use for 'Italic' notes text. The menu lists only styles provided by the selected Italic font, plus options for generating a '+Fake' style for Italic if this style does not appear to exist in the selected font family.");
            hints["ppItalicFakeBaseNotes"] = Localizer.Str("Select the font style to use as the base to which weight or skew are applied when generating the fake Italic font style.");
            hints["ppItalicFakeWeightNotes"] = Localizer.Str("Enter the weight of the outline stroke to apply to the Character Color setting for generating the fake font style, specified as a fraction of 1000 (‰) of the font size. Leave blank to use a default of '0 ‰' for this Italic style.") + Environment.NewLine + tPermiYuen;
            hints["ppItalicFakeSkewNotes"] = Localizer.Str("Enter the amount of skew to apply to the Advanced Character Formats > Skew setting for generating the fake font style, specified in degrees (°). Leave blank to use a default of '10°' for this Italic style.") + Environment.NewLine + tDegree;
            hints["ppBoldFontNameNotes"] = Localizer.Str("Select the font family to use whenever a generic 'Bold' style is specified in other job specifications or InDesign styles for notes text.");
            hints["ppBoldFaceNameNotes"] = Localizer.Str("Select the font style to use for 'Bold' notes text. The menu lists only styles provided by the selected Bold font, plus options for generating a '+Fake' style for Bold if this style does not appear to exist in the selected font family.");
            hints["ppBoldFakeBaseNotes"] = Localizer.Str("Select the font style to use as the base to which weight or skew are applied when generating the fake Bold font style.");
            hints["ppBoldFakeWeightNotes"] = Localizer.Str("Enter the weight of the outline stroke to apply to the Character Color setting for generating the fake font style, specified as a fraction of 1000 (‰) of the font size. Leave blank to use a default of '10 ‰' for this Bold style.") + Environment.NewLine + tPermiYuen;
            hints["ppBoldFakeSkewNotes"] = Localizer.Str("Enter the amount of skew to apply to the Advanced Character Formats > Skew setting for generating the fake font style, specified in degrees (°). Leave blank to use a default of '0°' for this Bold style.") + Environment.NewLine + tDegree;
            hints["ppHideCaptions"] = Localizer.Str("Check to hide illustration captions.");
            hints["ppImageToCaptionSpace"] = Localizer.Str("Enter the amount of space to add between an illustration and its caption. Leave blank to use a default of one line.") + Environment.NewLine + tPt;
            hints["ppShowFigReference"] = Localizer.Str("Check to show illustration references. This will only have an effect if the reference exists in the '\\fig ...\\fig*' marker properties in the project text. Un-check to hide references.");
            hints["ppHeaderLabelsFontStyle"] = Localizer.Str("Select the font style to use for table column header text (USFM '\\th#').");
            hints["ppTableSpaceBefore"] = Localizer.Str("Enter the amount of space to add before tables. Leave blank to use a default of 1/2 of the body text leading.") + Environment.NewLine + tPt;
            hints["ppTableSpaceAfter"] = Localizer.Str("Enter the amount of space to add after tables. Leave blank to use a default of 1/2 of the body text leading.") + Environment.NewLine + tPt;
            hints["ppConcordance"] = Localizer.Str("Check if you are typesetting the project's CNC or NDX books, and these books contain the output from the Concordance Builder or Names Index Builder tools.");
            hints["ppConcNumberOfColumns"] = Localizer.Str("Select from 1 to 5 columns. The width of the resulting text column must be in agreement with the values supplied in the Concordance Builder or Names Index Builder tools when configuring typesetting options and exporting the text to Paratext.");
            hints["ppConcContinueKeyword"] = Localizer.Str("Check to to repeat the current heading text at the top of a new column. Un-check to continue the section without repeating the current heading text.");
            hints["ppConcContinuationChar"] = Localizer.Str("Enter the character(s) to be used to indicate a heading continuation. Leave blank for no continuation indicator.");
            hints["ppConcContinuationCharLoc"] = Localizer.Str("Select the location for the continuation character. Select 'Before' to add the continuation character before the continued heading text, or 'After' to add the continuation character after the heading text.");
            // Setting ppDiglot to "Yes" also triggers the rule that rejects it together with a job
            // type starting with "Custom".
            hints["ppDiglot"] = Localizer.Str("Check if you are typesetting a diglot. The remaining diglot specification options will be enabled. When enabling this option, the current open job is the Primary project.");
            // In a diglot, an empty value or a GUID that resolved to no project is reported under
            // this key.
            hints["ppDiglotSecondaryProject"] = Localizer.Str("Select the project which contains the Secondary text.");
            // In a diglot this must be non-empty, and a secondary job whose saved
            // ppChineseJapaneseLayout is "Vertical" is reported here.
            hints["ppDiglotSecondaryProjectJob"] = Localizer.Str("Select the Secondary project job which contains the specifications and the InDesign tagged text files prepared for use in this diglot layout.");
            hints["buttonCreateSecondaryTaggedText"] = Localizer.Str("Click to create or update the InDesign tagged text files for the Secondary project job. No InDesign documents will be created.") + Environment.NewLine + Environment.NewLine +
                Localizer.Str("Regenerating the tagged text is necessary whenever there are updates to the Secondary project text, or when the Secondary secondary project's job specifications or saved styles have changed. This button provides a quick method for updating the files without requiring any InDesign documents to be generated.");
            hints["buttonSwitchPrimarySecondary"] = Localizer.Str("Click to open the selected Secondary project's job in the specifications interface.") + Environment.NewLine + Environment.NewLine +
                Localizer.Str("The diglot layout options are disabled. The Primary project and its diglot configuration are displayed at the right side of the Diglot tab. Make any necessary changes to the Secondary project job and the click 'Return' to switch back and re-open the Primary Project.");
            hints["ppDiglotColumnLayout"] = Localizer.Str("Select the column layout for the pages. Select 'Primary text in left column' to produce the same column layout on every page, or 'Primary Text in outside column' to produce a mirrored column layout on left and right side pages.");
            // The cross-field rule for this spec requires both resulting columns to be at least 20
            // mm wide.
            hints["ppDiglotSecondaryProjectColWidth"] = Localizer.Str("Enter the column width for the secondary project. Enter percentages (e.g. 45%) or absolute values (e.g. 55mm). Entering 45% makes the Secondary project's column 45% of the available text width. Leave blank to use a default of '50%', making both columns the same width.") + Environment.NewLine + tPercentOpt;
            hints["ppDiglotFnFrameAtBottom"] = Localizer.Str("Check to typeset footnotes at the bottom of the page (with any necessary whitespace added between the notes and the body). Un-check to typeset footnotes directly under the body (with any necessary whitespace added between the notes and the bottom of the page).");
            hints["ppDiglotAlignmentOptions"] =
                Localizer.Str("Select which elements of the Primary and Secondary texts should be horizontally aligned.") + Environment.NewLine + Environment.NewLine +
                Localizer.Str("'Align Chapters' causes alignment at new chapters.") + Environment.NewLine + Environment.NewLine +
                Localizer.Str("'Align Chapter and Verse Paragraphs' causes alignment at new chapters, and also at paragraphs which begin with the same verse number.") + Environment.NewLine + Environment.NewLine +
                Localizer.Str("'Align Chapters and Section Breaks' causes alignment at new chapters, and also at section headings followed by paragraphs which begin with the same verse number.") + Environment.NewLine + Environment.NewLine +
                Localizer.Str("'Align Top of Columns' causes alignment of the first references at the top of each column, but without further alignment of chapters or verse paragraphs.") + Environment.NewLine + Environment.NewLine +
                Localizer.Str("'None' results in no alignments. In this case, Publishing Assistant will only flow the texts for primary and secondary projects into the document according to the specified column layout (above).");
            // Must be non-empty in a diglot, the rule it shares with ppDiglotPgNumSource and
            // ppDiglotRunningHeaderSource.
            hints["ppDiglotRespectVersification"] = Localizer.Str("Check to evaluate versification differences between both project texts when aligning verses. Un-check to ignore versification differences.");
            hints["ppSecondaryTextOffset"] = Localizer.Str("The appearance of some combinations of languages/scripts and fonts can be improved by adjusting the vertical position of one text higher or lower.") + Environment.NewLine + Environment.NewLine +
                Localizer.Str("Enter the amount to offset the vertical position of the secondary text. Enter a positive value to adjust the text up, or a negative value to adjust the text down.") + Environment.NewLine + tEm;
            hints["ppDiglotRunningHeaderSource"] = Localizer.Str("Select 'Primary Text' or 'Secondary Text' as the source of the running header information. Select 'Text In Page Outside Column' to have the source for the running header content based on the text occurring the outside column on each page. The result of selecting 'Text in Page Outside Column' will depend on the job's setting for Column Layout.");
            hints["ppDiglotPgNumSource"] = Localizer.Str("Select 'Primary Text' or 'Secondary Text' as the source of the page number content. The impact of this setting relates to the configuration for the page number, such as the 'Page Number Script', and not the page number itself.");
            // Here are some from before PA7
            hints["ppTitleMainLeading"] = ""; // Name changed in ppTitleMainSize
            hints["ppRunningHeaderBookNameChapterSeparator"] = ""; // exists but unused
            hints["ppDiglotMaintainRegistration"] = ""; // We have no control for this. It is hard-wired.
            // Button help follows; these keys are control names and are found by their exact
            // spelling.
            hints["buttonCreateIDDocs"] = Localizer.Str("Create the selected documents in InDesign. SHIFT - bypass confirmation dialog");
            hints["buttonAppendToOpenDocument"] = Localizer.Str("Append to the open InDesign document.");
            hints["buttonOpenInDesign"] = Localizer.Str("Open the selected version of InDesign.");
            hints["buttonOpenJob"] = Localizer.Str("Open the selected job in InDesign.");
            hints["buttonCreateNewJob"] = Localizer.Str("Create a new job for the selected project. Opens a dialog box for entering the name of the new job.");
            hints["buttonRefreshStyles"] = Localizer.Str("Reload the list of templates and template bundles from the template folder.");
            hints["uiApplyTemplateButton"] = Localizer.Str("Load the job specifications from the selected template or template bundle.");
            hints["buttonReturnToPrimary"] = Localizer.Str("Reload the primary job.");
            hints["buttonAdjustFit"] = Localizer.Str("Adjust the specifications to get an even number of lines on the screen.");
            hints["buttonResetFit"] = Localizer.Str("Undo the last adjustment.");
            hints["buttonBooks"] = Localizer.Str("Change the list of scripture books to be created.");
            hints["buttonEditPageLayout"] = Localizer.Str("Edit the layout of each Custom Layout page.");
            hints["radioButtonFitLines"] = Localizer.Str("Make one more line of text fit into the body frame.");
            hints["radioButtonKeepLines"] = Localizer.Str("Make the existing number of lines text fit exactly into the body frame.");
            // This replaces the longer ppOptimizeFit text assigned to the same key earlier, so
            // this shorter text is what is shown.
            hints["checkBoxOptimizeFit"] = Localizer.Str("Enable the functionality that exactly fits lines into the body frame.");
            // HelpDictionary hands this same instance to every caller, so callers are expected to
            // treat it as read-only.
            return hints;
        }

        /// <summary>
        /// Copies the keys into a new set each call, so the set includes group labels and control
        /// names as well as spec names.
        /// </summary>
        public static HashSet<string> GetConfiguredHelps()
        {
            // Reading HelpDictionary here builds the dictionary if no earlier call has.
            return HelpDictionary.Keys.ToHashSet();
        }

        /// <summary>
        /// Returns a list of strings corresponding to the names of the text boxes and combo boxes and
        /// button labels in the order that they should prime focus when receiving successive tabs
        /// from the last control with focus.
        /// </summary>
        public static List<string> TabOrderTable()
        {
            // The order here is the focus order within and across tabs. Names must match the
            // form's control names exactly, and entries are not checked against configs or the
            // help dictionary.
            string[] fieldNames = {
                // This identifies the title and chapter/verse for the job
                "ppPtwProject",
                "ppIDVersion",
                "buttonOpenInDesign",
                "ppJobName", 
                "ppJobType",
                "buttonOpenJob",
                "buttonCreateNewJob",


                "tabControlJobSpecifications",
                // Tab 'Basic Setup':
                // Starting template
                "radioButtonNoTemplate",
                "radioButtonCurrentTxt",
                "radioButtonUseTemplate",
                "comboBoxTemplate",
                "buttonRefreshStyles",
                "uiTemplatesListBox",
                "pictureBoxTemplate",
                // Page
                "ppPageWidth",
                "ppPageHeight",
                "ppNumberOfColumns",
                "ppColumnGutter",
                "ppColumnGutterRule",
                "ppColumnGutterRuleTopOffset",
                "ppColumnGutterRuleBottomOffset",
                "ppGridStartingPoint",
                "ppMarginTop",
                "checkBoxAdjustTopMargin",
                "ppMarginBottom",
                "checkBoxAdjustBottomMargin",
                "ppMarginInside",
                "ppMarginOutside",
                "buttonEditPageLayout",
                "ppChineseJapaneseLayout",
                // Running Header
                "ppFontRunningHeaderName",
                "ppFontRunningHeaderStyle",
                "ppFontRunningHeaderSize",
                "ppSpacingInterlineHeader",
                "ppHeaderLocation",
                "ppRunningHeaderSpaceBelow",
                "checkBoxAdjustSpaceBetween",
                // Body Text
                "ppFontName",
                "ppFontStyle",
                "ppFontSize",
                "ppSpacingInterline",
                "checkBoxAdjustBodyLeading",
                "ppMinSpaceBetweenBodyAndNotes",
                "ppLineAki",
                "ppCharacterAki",
                "ppGridCharacters",
                "ppGridLines",
                // Notes and Cross-references
                "ppFontNoteName",
                "ppFontNoteStyle",
                "ppFontSizeNotes",
                "ppSpacingInterlineNotes",
                "ppDescenderPadding",
                "ppNoteFrameBottomOffset",
                "ppLineAkiNotes",
                "ppCharacterAkiNotes",
                // Optimize Fit
                "checkBoxOptimizeFit",
                "radioButtonKeepLines",
                "radioButtonFitLines",
                "buttonAdjustFit",
                "buttonResetFit",


                // Tab "Titles and Verses"
                "ppChapterNumber",
                "ppChapterString",
                "ppSingleChapterBookHideChapterNum",
                "ppVerseFirstInChapterDisplay",
                "ppPsalmsChapterNumber",
                "ppPsalmString",
                "ppPsalmsVerseFirstInChapterDisplay",
                "ppFontTitleHeadingChapterName",
                "ppFontTitleHeadingChapterStyle",
                "ppFontTitleHeadingChapterSize",
                "ppSpacingTitleHeadingChapterInterline",
                "ppCenteredChapterHeading",
                "ppSpacingTitleHeadingChapterMarginTop",
                "ppSpacingTitleHeadingChapterMarginBottom",
                "ppVerseFontStyle",
                "ppVerseFormatRaised",
                "ppVerseNumberScriptName",
                "ppMarginalVerses",
                "ppMarginalVersesLocation",
                "ppMarginalVersesOffset",
                "ppMarginalVersesToShow",
                "ppMarginalVersesHideInBody",
                "ppMarginalVersesTextMarker",
                "ppMarginalVersesPoetryMarkers",
                // Titles and Sections
                "ppTitleMainFontName",
                "ppTitleMainStyle",
                "ppTitleMainSize",
                "ppFontTitleMajorSectionFontName",
                "ppFontTitleMajorSectionStyle",
                "ppFontTitleMajorSectionSize",
                "ppSpacingTitleMajorSectionInterline",
                "ppAlignTitleMajorSection",
                "ppSpacingTitleMajorSectionMarginTop",
                "ppSpacingTitleMajorSectionMarginBottom",
                "ppFontTitleMajorSectionReferenceStyle",
                "ppFontTitleMajorSectionReferenceSize",
                "ppFontTitleSectionFontName",
                "ppFontTitleSectionStyle",
                "ppFontTitleSectionSize",
                "ppSpacingTitleSectionInterline",
                "ppAlignTitleSection",
                "ppSpacingTitleSectionMarginTop",
                "ppSpacingTitleSectionMarginBottom",
                "ppFontTitleSectionReferenceStyle",
                "ppFontTitleSectionReferenceSize",
                "ppFontTitleSubSectionFontName",
                "ppFontTitleSubSectionStyle",
                "ppFontTitleSubSectionSize",
                "ppSpacingTitleSubSectionInterline",
                "ppAlignTitleSubSection",
                "ppSpacingTitleSubSectionMarginTop",
                "ppSpacingTitleSubSectionMarginBottom",
                "ppFontTitleSubSectionReferenceStyle",
                "ppFontTitleSubSectionReferenceSize",
                "ppPreserveSpaceBefore",


                // Tab 'Notes/Xrefs':
                // Footnotes
                "ppTypesetFNotes",
                "ppFNoteCallerSequence",
                "ppFNoteNumbering",
                "ppFNoteCallerFontStyle",
                "ppHideFNoteCallee",
                "ppNoteOnNewline",
                "ppFNoteIncludeReference",
                "ppCJKNoteStyle",
                // Xrefs
                "ppTypesetXRefs",
                "ppXRefUseFNoteSequence",
                "ppXRefCallerSequence",
                "ppXRefNumbering",
                "ppXRefCallerFontStyle",
                "ppHideXRefCallee",
                "ppXRefOnNewline",
                "ppMergeFNotesAndXRefs",
                // Glossary Words
                "ppGlossaryCaller",
                "ppGlossaryCallerAfter",
                "ppGlossaryCallerFontStyle",
                "ppNoteFrameStyle",
                "ppNoteRule",
                "ppNoteFrameGutterWidth",
                "ppNoteGutterRule",
                "ppEFNoteCallerSequence",
                "ppEFNoteNumbering",
                "ppEFNoteCallerFontStyle",
                "ppHideEFNoteCallee",
                "ppEFNoteIncludeReference",
                "flowLayoutPanelCategories",


                // Tab 'Justification':
                "ppSpacingWordSquash",
                "ppSpacingWordBasic",
                "ppSpacingWordStretch", 
                "ppSpacingLetterSquash",
                "ppSpacingLetterBasic",
                "ppSpacingLetterStretch", 
                "ppSpacingGlyphScaleSquash",
                "ppSpacingGlyphScaleBasic",
                "ppSpacingGlyphScaleStretch",
                "ppKern", 
                "ppParJustify",
                "ppNRComposer",
                "ppOMA",
                "ppDisable1stParaIndent",
                "ppHyphenation",
                "ppHyphenateWordsWithAtLeast",
                "ppHyphenateAfterFirst",
                "ppHyphenateBeforeLast",
                "ppHyphenLimit",
                "ppHyphenationZone",
                "ppHyphenateCapitalizedWords",
                "ppHyphenateLastWord",
                "ppHyphenateAcrossColumns",
                "ppIgnoreUnapprovedHyphenation",


                // Tab 'ME Options':
                "ppPageBinding",
                "ppCharacterDirection",
                "ppParagraphJustification",
                "ppKashidas",
                "ppDiacriticPositioning",
                "ppHindiDigits",
                // Page Header/Footer
                "ppHeaderOutsideLP",
                "ppHeaderCenterLP",
                "ppHeaderInsideLP",
                "ppHeaderInsideRP",
                "ppHeaderCenterRP",
                "ppHeaderOutsideRP",
                "ppFooterInside", 
                "ppFooterCenter", 
                "ppFooterOutside",
                "ppRunningHeaderChapterVerseSeparator",
                "ppRunningHeaderConsecutiveSeparator",
                "ppRunningHeaderNonConsecutiveSeparator",
                "ppRunningHeaderNonConsecutiveSeparatorVerseOnly",
                "ppHeaderReferenceHandling",
                "ppPageNumberScriptName",
                "ppShowPageNumberFirstPage",
                // RTL fonts
                "ppItalicFontName",
                "ppItalicFaceName",
                "ppBoldFontName",
                "ppBoldFaceName",
                "ppBoldItalicFontName",
                "ppBoldItalicFaceName",
                "ppItalicFontNameNotes",
                "ppItalicFaceNameNotes",
                "ppBoldFontNameNotes",
                "ppBoldFaceNameNotes",
                

                // Tab 'Other':
                "ppHideCaptions",
                "ppImageToCaptionSpace",
                "ppShowFigReference",
                "ppHeaderLabelsFontStyle",
                "ppTableSpaceBefore",
                "ppTableSpaceAfter",
                "ppConcordance",
                "ppConcNumberOfColumns",
                "ppConcContinueKeyword",
                "ppConcContinuationChar",
                "ppConcContinuationCharLoc",


                // Tab 'Diglot':
                "ppDiglot",
                "ppDiglotSecondaryProject",
                "buttonSwitchPrimarySecondary",
                "ppDiglotSecondaryProjectJob",
                "buttonCreateSecondaryTaggedText",
                "ppDiglotRespectVersification",
                "ppDiglotMaintainRegistration",
                "buttonReturnToPrimary",


                "buttonBooks",
                // Buttons
                "buttonAppendToOpenDocument",
                "buttonCreateIDDocs"};
            // A new list is returned on each call, so callers may modify it freely.
            return new List<string>(fieldNames);
        }
	}
}
