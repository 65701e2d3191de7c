/*
 * An HtmlEditorAdaptor whose Firefox options start from a fresh set with WhiteSpacePreWrap false;
 * a caller's options go to ApplyOptions on that set, and the parameterless constructor passes the
 * same false setting.
 */
namespace quavitra
{
    public class HtmlEditorAdaptorWithoutWsPreWrap : HtmlEditorAdaptor
    {
        public HtmlEditorAdaptorWithoutWsPreWrap()
            : this(new Adaptor.FirefoxHtmlEditorOptions { WhiteSpacePreWrap = false })
        {
        }

        public HtmlEditorAdaptorWithoutWsPreWrap(Adaptor.FirefoxHtmlEditorOptions firefoxOptions)
            : base(new HtmlEditorAdaptorOptions
            {
                FirefoxOptions = new Adaptor.FirefoxHtmlEditorOptions { WhiteSpacePreWrap = false }.ApplyOptions(firefoxOptions)
            })
        {
        }
    }
}
