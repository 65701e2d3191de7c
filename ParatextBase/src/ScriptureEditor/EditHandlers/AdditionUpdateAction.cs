/*
 * Lists three addition updates: update from HTML, delete, replace content.
 */
using Paratext.Data;
using Paratext.InternalShared.ScriptureEditor;
using PtxUtils;
using SIL.Scripture;

namespace Paratext.Base.ScriptureEditor.EditHandlers
{
	enum AdditionUpdateAction
	{
		UpdateFromHtml,
		Delete,
		ReplaceContent
	}
}
