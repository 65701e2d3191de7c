/*
 * An HtmlEditorAdaptor preset with white-space pre-wrap off and the find and print dialogs
 * enabled; with no constructor arguments, these settings cannot be changed at creation.
 */
namespace quavitra
{
    public class HtmlEditorAdaptorWithoutWsPreWrapAndWithPrintAndFindDialogEnabled : HtmlEditorAdaptor
    {
        public HtmlEditorAdaptorWithoutWsPreWrapAndWithPrintAndFindDialogEnabled()
            : base(new HtmlEditorAdaptorOptions
            {
                FirefoxOptions = new Adaptor.FirefoxHtmlEditorOptions
                {
                    WhiteSpacePreWrap = false,
                    EnableFindDialog = true,
                    EnablePrintDialog = true
                }
            })
        {
        }
    }
}
