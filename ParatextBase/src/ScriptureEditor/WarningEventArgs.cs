/*
 * Event data for a warning: the message and how long to show it, both fixed by the constructor. It
 * inherits Handled from HandledEventArgs, and ShowDismissCountdownForWarnings is its one settable
 * property.
 */
using System.ComponentModel;

namespace Paratext.Base.ScriptureEditor
{
    public class WarningEventArgs : HandledEventArgs
    {
        public string Message { get; private set; }
        public uint ShowTimeMilliseconds { get; private set; }
        public bool ShowDismissCountdownForWarnings { get; set; }

        public WarningEventArgs(string message, uint showTimeMilliseconds)
        {
            Message = message;
            ShowTimeMilliseconds = showTimeMilliseconds;
        }
    }
}
