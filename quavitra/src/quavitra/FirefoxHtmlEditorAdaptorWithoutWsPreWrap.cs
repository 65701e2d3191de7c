/*
 * An empty subclass that inherits all the behaviour of HtmlEditorAdaptorWithoutWsPreWrap
 * unchanged.
 */
namespace quavitra
{
    public class FirefoxHtmlEditorAdaptorWithoutWsPreWrap : HtmlEditorAdaptorWithoutWsPreWrap
    {
    }
}
