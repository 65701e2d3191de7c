/*
 * Holds an adaptor, a mouse event argument and a callback, so that the callback can be run later
 * with those same two values by calling Run.
 */
using quavitra;
using Gecko;

namespace Adaptor
{
	internal class DelayedLinuxContextMenuEvent
	{
		public DelayedLinuxContextMenuEvent(AdaptorHTMLEventObj adaptor, DomMouseEventArgs arg, DoEvent method)
		{
			_adaptor = adaptor;
			_arg = arg;
			_method = method;
		}

		private AdaptorHTMLEventObj _adaptor;
		private DomMouseEventArgs _arg;

		public void Run()
		{
			_method(_adaptor, _arg);
		}

		private DoEvent _method;
		public delegate void DoEvent(AdaptorHTMLEventObj adaptor, DomEventArgs arg);
	}
}
