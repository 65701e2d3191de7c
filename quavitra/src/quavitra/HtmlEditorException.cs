/*
 * The HTML editor's exception type, carrying a message and supporting serialization through its
 * protected constructor.
 */
using System;
using System.Runtime.Serialization;

namespace quavitra
{
    [Serializable]
    public class HtmlEditorException : ApplicationException
    {
        public HtmlEditorException(string message) : base(message) { }

        protected HtmlEditorException(SerializationInfo info, StreamingContext context) : base(info, context) { }
    }
}
