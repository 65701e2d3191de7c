/*
 * Builds and caches the tooltip texts for the publishing form's buttons, keyed by control name.
 * Each text joins localized phrases for the plain click and for its SHIFT, CTRL and ALT variants.
 * GetHelpMessage strips a "linkLabel" prefix from the name and reads HelpDictionary, which calls
 * PopulateHelpDictionary on first access and then keeps the result. A name with no entry is logged
 * and gets a localized fallback message instead of an exception. The cache is never rebuilt, so
 * its texts stay in the language that was active when it was first read.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using PtxUtils;
using Newtonsoft.Json;
using DiffPlex.DiffBuilder.Model;
using PublishingAssistant.Utilities;
using NetLoc;
using Paratext.Data;
using InDesign;
using System.Windows.Controls;
using System.Windows;
using DiffPlex.DiffBuilder;
using Paratext.Data.Languages;

namespace PublishingAssistant.PAForms
{
    /// <summary>
    /// Custom help messages dictionary
    /// </summary>
    class PublishingAssistantFormConfiguration
    {
        /// <summary>
        ///  Help button information to be shown on mouse rollover.
        ///  The KEY of the dictionary item is the name of the control.
        ///  If it's a LinkLabel, it may also have "linkLabel" at the beginning, which is removed before the lookup.
        /// </summary>
        private static Dictionary<string, string> helpDictionary;
        /// <summary>
        /// The first read fills the backing field and later reads reuse it, so
        /// PopulateHelpDictionary normally runs once per process.
        /// </summary>
        public static Dictionary<string, string> HelpDictionary
        {
            get
            {
                if (helpDictionary == null)
                {
                    helpDictionary = PopulateHelpDictionary();
                }
                return helpDictionary;
            }
        }

        /// <summary>
        /// Returns the help text for a control name, and never returns null from either path. The
        /// "linkLabel" prefix check uses ordinal comparison, so it is case-sensitive: a name
        /// starting with "LinkLabel" keeps that prefix and is looked up as given.
        /// </summary>
        public static string GetHelpMessage(string specName)
        {
            var lookupName = StringUtilities.EnsureNotStartsWith(specName, "linkLabel", StringComparison.Ordinal);
            // A missing key does not throw. Both the raw and the stripped name are logged so a
            // mismatch between a control's name and the dictionary keys can be traced. The user
            // then sees a localized apology in place of help.
            if (!HelpDictionary.ContainsKey(lookupName))
            {
                ErrorUtils.LogParameters("specName", specName, "lookupName", lookupName);
                ErrorUtils.FirstTimeTraceFail("There is no help message configured for this control.");
                return Localizer.Str("Sorry. Help is missing for this control.");
            }
            // Reads through the property rather than the field, which also covers a first call
            // whose ContainsKey check already filled the cache.
            return HelpDictionary[lookupName];
        }

        /// <summary>
        /// Each phrase is localized once into a local and then reused across many entries, so a
        /// shared phrase such as "Don't validate" reads the same on every button. Every entry
        /// follows one pattern: the primary action, then " / ", then modifier-prefixed alternates
        /// separated by "; ".
        /// </summary>
        private static Dictionary<string, string> PopulateHelpDictionary()
        {
            var textDictionary = new Dictionary<string, string>();
            // The bare SHIFT and CTRL words are kept apart from the prefixed forms because the
            // combined SHIFT-CTRL prefix used for the notes button is built from them directly.
            string shift = Localizer.Str("SHIFT");
            string ctrl = Localizer.Str("CTRL");
            // Each prefix ends in " - ", so "SHIFT - " followed by a phrase reads as a modifier
            // label and then the action.
            string leftclickWithShift = shift + " - ";
            string leftclickWithCtrl = ctrl + " - ";
            string leftclickWithAlt = Localizer.Str("ALT") + " - ";
            string shrink__paragraph_TT1 = Localizer.Str("Shrink paragraph");
            string ignore__validate_TT2 = Localizer.Str("Don't validate");
            string reset__paragraph_TT3 = Localizer.Str("Reset paragraph");
            string expand__paragraph_TT4 = Localizer.Str("Expand paragraph");
            string shrink__column_TT5 = Localizer.Str("Shrink column");
            string shrink__until_a_line_is_pulled_from_next_column_TT6 = Localizer.Str("Shrink until a line is pulled from next column");
            string reset__column_TT7 = Localizer.Str("Reset column");
            string only_reset_column_height__diglot__TT8 = Localizer.Str("Only reset column height (diglot)");
            string expand__column_TT9 = Localizer.Str("Expand column");
            string expand__until_a_line_is_pushed_to_next_column_TT10 = Localizer.Str("Expand until a line is pushed to next column");
            string shrink__page_TT11 = Localizer.Str("Shrink page");
            string reset__page_TT12 = Localizer.Str("Reset page");
            string also_process_all_following_pages_TT13 = Localizer.Str("Also process all following pages");
            string expand__page_TT14 = Localizer.Str("Expand page");
            string adjust__selected_page_TT15 = Localizer.Str("Adjust selected page");
            string reset_page__before_adjusting_TT16 = Localizer.Str("Reset page before adjusting");
            string adjust__without_shrinking_TT17 = Localizer.Str("Adjust without shrinking");
            string move_to_next_page_when_successful_TT18 = Localizer.Str("Move to next page when successful");
            string adjust_all_pages_TT19 = Localizer.Str("Adjust all pages");
            string don_t_stop_if__validate__fails_TT20 = Localizer.Str("Don't stop if validate fails");
            string also_process_all_following_documents_TT21 = Localizer.Str("Also process all following documents");
            string update_header_on_selected_page_TT22 = Localizer.Str("Update header on selected page");
            string update_header_on_all_pages_TT23 = Localizer.Str("Update header on all pages");
            string rebuild_gutter_rule_on_selected_page_TT24 = Localizer.Str("Rebuild gutter rule on selected page");
            string rebuild_gutter_rule_on_all_pages_TT25 = Localizer.Str("Rebuild gutter rule on all pages");
            string rebuild_verses_in_margin_TT26 = Localizer.Str("Rebuild verses in margin");
            string rebuild_verses_in_margin_on_all_pages_TT27 = Localizer.Str("Rebuild verses in margin on all pages");
            string import_illustrations_on_selected_page_TT28 = Localizer.Str("Import illustrations on selected page");
            string place_notes_into_the_note_frame_TT29 = Localizer.Str("Place notes into the note frame");
            string place_both_languages__notes__diglot__TT30 = Localizer.Str("Place both languages' notes (diglot)");
            string resize_note_frame_TT31 = Localizer.Str("Resize note frame");
            string move_a_note__move_the_hidden_note_text_to_another_page__TT32 = Localizer.Str("Move a note (move the hidden note text to another page)");
            string thread_note_frames_across_pages_of_spread_TT33 = Localizer.Str("Thread note frames across pages of spread");
            string unthread_note_frames_TT34 = Localizer.Str("Unthread note frames");
            string validate_selected_page_TT35 = Localizer.Str("Validate selected page");
            string don_t_check_column_bottoms_TT36 = Localizer.Str("Don't validate column bottoms");
            string validate_all_pages_TT37 = Localizer.Str("Validate all pages");
            string add_page_to_end_of_document_TT38 = Localizer.Str("Add page to end of document");
            string adjust_new_page_after_adding_TT39 = Localizer.Str("Adjust new page after adding");
            string add_pages_to_end_of_document_TT40 = Localizer.Str("Add pages to end of document");
            string don_t_stop_to_place_library_content_on_added_pages_TT41 = Localizer.Str("Don't stop to place library content on added pages");
            string adjust_new_pages_after_adding_TT42 = Localizer.Str("Adjust new pages after adding");
            string create_next_document_TT43 = Localizer.Str("Create next document");
            string bypass_confirmation_dialog_TT44 = Localizer.Str("Bypass confirmation dialog");
            
            // In English this gives "Shrink paragraph / SHIFT - Don't validate".
            textDictionary["uiShrinkParagraphButton"] = shrink__paragraph_TT1 + " / " + leftclickWithShift + ignore__validate_TT2;
            textDictionary["uiResetParagraphButton"] = reset__paragraph_TT3 + " / " + leftclickWithShift + ignore__validate_TT2;
            textDictionary["uiExpandParagraphButton"] = expand__paragraph_TT4 + " / " + leftclickWithShift + ignore__validate_TT2;
            // The order of the modifier alternates differs from button to button. Here CTRL comes
            // before SHIFT, giving "Shrink column / CTRL - Shrink until a line is pulled from next
            // column; SHIFT - Don't validate". The order only affects how the text is displayed.
            textDictionary["uiShrinkColumnButton"] = shrink__column_TT5 + " / " + leftclickWithCtrl + shrink__until_a_line_is_pulled_from_next_column_TT6 + "; " + leftclickWithShift + ignore__validate_TT2;
            textDictionary["uiResetColumnButton"] = reset__column_TT7 + " / " + leftclickWithShift + ignore__validate_TT2 + "; " + leftclickWithCtrl + only_reset_column_height__diglot__TT8;
            textDictionary["uiExpandColumnButton"] = expand__column_TT9 + " / " + leftclickWithCtrl + expand__until_a_line_is_pushed_to_next_column_TT10 + "; " + leftclickWithShift + ignore__validate_TT2;
            textDictionary["uiShrinkPageButton"] = shrink__page_TT11 + " / " + leftclickWithShift + ignore__validate_TT2;
            // This entry lists three alternates. The ALT and CTRL phrases are the same strings
            // used by other buttons, so a change to one phrase changes every tooltip that uses it.
            textDictionary["uiResetPageButton"] = reset__page_TT12 + " / " + leftclickWithShift + ignore__validate_TT2 + "; " + leftclickWithAlt + also_process_all_following_pages_TT13 + "; " + leftclickWithCtrl + only_reset_column_height__diglot__TT8;
            textDictionary["uiExpandPageButton"] = expand__page_TT14 + " / " + leftclickWithShift + ignore__validate_TT2;
            textDictionary["uiAdjustPageButton"] = adjust__selected_page_TT15 + " / " + leftclickWithCtrl + reset_page__before_adjusting_TT16 + " ;" + leftclickWithShift + adjust__without_shrinking_TT17 + "; " + leftclickWithAlt + move_to_next_page_when_successful_TT18;
            textDictionary["uiAdjustAllPagesButton"] = adjust_all_pages_TT19 + " / " + leftclickWithCtrl + reset_page__before_adjusting_TT16 + "; " + leftclickWithShift + don_t_stop_if__validate__fails_TT20 + "; " + leftclickWithAlt + also_process_all_following_documents_TT21;
            // Buttons with no modifier variants get the bare phrase, without the " / " separator.
            textDictionary["uiUpdateHeaderButton"] = update_header_on_selected_page_TT22;
            textDictionary["uiUpdateAllHeadersButton"] = update_header_on_all_pages_TT23 + " / " + leftclickWithAlt + also_process_all_following_documents_TT21;
            textDictionary["uiRebuildGutterButton"] = rebuild_gutter_rule_on_selected_page_TT24;
            textDictionary["uiRebuildAllGuttersButton"] = rebuild_gutter_rule_on_all_pages_TT25 + " / " + leftclickWithAlt + also_process_all_following_documents_TT21;
            textDictionary["uiRebuildMarginalVersesButton"] = rebuild_verses_in_margin_TT26;
            textDictionary["uiRebuildAllMarginalVersesButton"] = rebuild_verses_in_margin_on_all_pages_TT27 + " / " + leftclickWithAlt + also_process_all_following_documents_TT21;
            textDictionary["uiImportIllustrationsButton"] = import_illustrations_on_selected_page_TT28;
            // The last alternate is written as shift + "-" + ctrl + " - " rather than with a
            // prefix variable, giving "SHIFT-CTRL - Resize note frame" in English.
            textDictionary["uiPlaceNotesButton"] = place_notes_into_the_note_frame_TT29 + " / " + leftclickWithShift + ignore__validate_TT2 + "; " + leftclickWithAlt + also_process_all_following_pages_TT13 + "; " + leftclickWithCtrl + place_both_languages__notes__diglot__TT30 + "; " + shift + "-" + ctrl + " - " + resize_note_frame_TT31;
            textDictionary["uiMoveNoteButton"] = move_a_note__move_the_hidden_note_text_to_another_page__TT32;
            textDictionary["uiThreadNoteFramesButton"] = thread_note_frames_across_pages_of_spread_TT33 + " / " + leftclickWithCtrl + unthread_note_frames_TT34;
            textDictionary["uiValidatePageButton"] = validate_selected_page_TT35 + " / " + leftclickWithCtrl + don_t_check_column_bottoms_TT36 + "; " + leftclickWithAlt + move_to_next_page_when_successful_TT18 + "; " + leftclickWithShift + don_t_stop_if__validate__fails_TT20;
            textDictionary["uiValidateAllPagesButton"] = validate_all_pages_TT37 + " / " + leftclickWithCtrl + don_t_check_column_bottoms_TT36 + "; " + leftclickWithAlt + also_process_all_following_documents_TT21 + "; " + leftclickWithShift + don_t_stop_if__validate__fails_TT20;
            textDictionary["uiAddPageButton"] = add_page_to_end_of_document_TT38 + " / " + leftclickWithCtrl + adjust_new_page_after_adding_TT39;
            textDictionary["uiAddAllPagesButton"] = add_pages_to_end_of_document_TT40 + " / " + leftclickWithShift + don_t_stop_to_place_library_content_on_added_pages_TT41 + "; " + leftclickWithCtrl + adjust_new_pages_after_adding_TT42;
            // Keys must match control names exactly. A control whose name is not listed here falls
            // through to the fallback branch in GetHelpMessage.
            textDictionary["uiCreateNextBookButton"] = create_next_document_TT43 + " / " + leftclickWithShift + bypass_confirmation_dialog_TT44;

            // The dictionary is returned to HelpDictionary, which caches it.
            return textDictionary;
        }
    }
}
