namespace PublishingAssistant
{
	/// <summary>
	/// The toolbar commands the keyboard helper (PAKeymander) posts to the main window as message
	/// 0x8001 with the command in LParam (PublishingAssistantForm.WndProc); numbered from 1 in the
	/// order of the toolbar's groups (B: shrink/reset, C: expand, D: adjust/rebuild/update, G, N,
	/// V: validate, X: add page/next book).
	/// </summary>
	public enum ButtonKeyboardHotKey
	{
		ButtonBParaShrink = 1,
		ButtonBColumnShrink,
		ButtonBPageShrink,
		ButtonBParaReset,
		ButtonBColumnReset,
		ButtonBPageReset,
		ButtonBParaExpand,
		ButtonCColumnExpand,
		ButtonCPageExpand,
		ButtonDAdjustSelected,
		ButtonDAdjustAll,
		ButtonDUpdateHeader,
		ButtonDUpdateHeaderAll,
		ButtonDRebuildGutterRuleSelected,
		ButtonDRebuildGutterRuleAll,
		ButtonDRebuildMarginalVerses,
		ButtonDRebuildMarginalAll,
		ButtonGImportIllustrations,
		ButtonNPlaceNotes,
		ButtonVValidateSelected,
		ButtonVValidateAll,
		ButtonXAddPage,
		ButtonXNextBook
	}
}
