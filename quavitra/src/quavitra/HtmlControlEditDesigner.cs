using System.Drawing;

namespace quavitra
{
	public enum Direction
	{
		Up,
		Down,
		Left,
		Right
	}

	/// <summary>A control that handles the editing keys of its HTML editor.</summary>
	public interface IHtmlControlEditDesignerTarget
	{
		void ShowContextMenu();

		/// <returns>true when the key was handled</returns>
		bool EnterPressed();

		void EscapePressed();

		void Tab(bool forward);

		void AltX();

		void ZoomLarger();

		void ZoomSmaller();

		void ZoomActual();

		/// <returns>true when the key was handled</returns>
		bool CursorKey(Direction keyDirection);
	}

	public interface IHtmlDataGridCellState
	{
		string Text { get; set; }

		int SelectionStart { get; set; }

		int SelectionLength { get; set; }
	}

	public interface ICellStyle
	{
		Color Color { get; set; }

		Color BackgroundColor { get; set; }
	}

	/// <summary>
	/// Edit designer that hands the editing keys (Enter, Escape, Tab, arrows, Alt+X, Ctrl with +, - or 0)
	/// and the context menu to its target. Returns 0 (S_OK) for an event it handled, 1 (S_FALSE) otherwise.
	/// </summary>
	public class HtmlControlEditDesigner : IHTMLEditDesigner
	{
		private const int Handled = 0;
		private const int NotHandled = 1;
		private readonly IHtmlControlEditDesignerTarget target;

		public HtmlControlEditDesigner(IHtmlControlEditDesignerTarget target)
		{
			this.target = target;
		}

		public int PreHandleEvent(int inEvtDispId, IHTMLEventObj e)
		{
			if (e.EventType == "contextmenu")
			{
				target.ShowContextMenu();
				return Handled;
			}
			return e.EventType == "keydown" && HandleKey(e) ? Handled : NotHandled;
		}

		private bool HandleKey(IHTMLEventObj e)
		{
			switch (e.keyCode)
			{
				case 13:
					return target.EnterPressed();
				case 27:
					target.EscapePressed();
					return true;
				case 9:
					target.Tab(!e.ShiftKey);
					return true;
				case 37:
					return target.CursorKey(Direction.Left);
				case 38:
					return target.CursorKey(Direction.Up);
				case 39:
					return target.CursorKey(Direction.Right);
				case 40:
					return target.CursorKey(Direction.Down);
				case 'X' when e.AltKey && !e.CtrlKey:
					target.AltX();
					return true;
				case 187 when e.CtrlKey:
				case 107 when e.CtrlKey:
					target.ZoomLarger();
					return true;
				case 189 when e.CtrlKey:
				case 109 when e.CtrlKey:
					target.ZoomSmaller();
					return true;
				case '0' when e.CtrlKey:
				case 96 when e.CtrlKey:
					target.ZoomActual();
					return true;
				default:
					return false;
			}
		}

		public int PostHandleEvent(int inEvtDispId, IHTMLEventObj e) => NotHandled;

		public int TranslateAccelerator(int inEvtDispId, IHTMLEventObj e) => NotHandled;

		public int PostEditorEventNotify(int inEvtDispId, IHTMLEventObj e) => NotHandled;
	}
}
