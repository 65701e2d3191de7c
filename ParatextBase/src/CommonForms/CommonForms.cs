/*
 * Declares form contracts: an input box whose caption, prompt, field text, options, project and
 * string validator are set before ShowDialog is called, and a provider of the selected projects
 * along with their names.
 */
using NetLoc;
using Paratext.Base;
using Paratext.Base.CommonForms;
using Paratext.Data;
using Paratext.Data.ProjectSettingsAccess;
using PtxUtils.Progress;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WeifenLuo.WinFormsUI.Docking;

namespace Paratext.Base.CommonForms
{
	public interface IInputBoxForm : IDisposable
	{
		Func<string, string> Validator { set; }
		string Text { set; }
		string PromptText { set; }
		string FieldText { get; set; }
		InputBoxOptions Options { set; }
		ScrText ScrText { set; }
		DialogResult ShowDialog(IWin32Window f);
		bool Focus();
		event EventHandler Shown;
	}

	public interface ISelectedScrTexts
	{
		List<ScrText> Selections { get; }
		List<string> SelectionNames { get; }
	}
}
