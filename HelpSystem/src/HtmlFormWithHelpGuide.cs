/*
 * Hosts an HTML form with a help panel and an optional guide. The constructor fills placeholders
 * in the given HTML with the help stylesheet, the help panel markup with localized Convert and
 * Cancel buttons, and a pixel offset, then passes the result to the base form. When the HTML
 * control is ready, the stored help text goes into the panel. If guides are enabled and one exists
 * for the form's Name, the guide window opens and each guide step is attached to its named
 * control. Closing that window removes the steps and shows the Show Guide link again, while More
 * help opens a help browser tagged with the form's name.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.XPath;
using NetLoc;
using quavitra;

namespace HelpSystem
{
    public class HtmlFormWithHelpGuide : HtmlForm
    {
        protected HtmlFormWithHelpGuide()
        {
            NetLoc.ParatextLocalizer.Ctrl((Control)this);
        }
        GuideForm guideForm ;
        string helpText;

        /// <summary>
        /// The constructor replaces ##SIZEOFBLOCKUNDERHELPPANEL## with a pixel count, so the fixed
        /// help panel sits that many pixels above the bottom of the page.
        /// </summary>
        const string _helpcss = @"
#helpPanel
{
  position: fixed; 
  bottom: ##SIZEOFBLOCKUNDERHELPPANEL##px; left: 0px;
  width: 100%;
  color: black; 
  background: #FFFFC0; 
  padding: 2px;  
  font-size: 90%;
  font-family: Arial, Helvetica, sans-serif;
}

#helpText
{
    font-size: 75%;
    min-height: 40px;
    display: inline-block;
    overflow: auto;
    width: 97%; /*fallback not used */
    width: calc(100% - 6px);
    font-family: Arial, Helvetica, sans-serif;
    padding: 2px;
}

/* this rule was copied from HelpBrowser.css */
guidestep
{
	background-color: #8080FF;
	border: 1px solid black;
	font-family: Sans-Serif;
	color: White;
	padding: 0px 3px 0px 3px;
	font-size: 9pt;
	font-weight:bold;
}

";

        /// <summary>
        /// string.Format fills {0} and {1} with the button captions, and OnHtmlLinkClicked matches
        /// on the linkMoreHelp and linkShowGuide hrefs.
        /// </summary>
        const string _helphtml =  @"
<div id = 'helpPanel'>
<span id='helpText'></span>
<br>
<div style='font-size: 90%;'><span style='left: 5px;'><a href='linkMoreHelp'>More help..</a></span><span style='position: absolute; right: 15px;'><a id='linkShowGuide' href='linkShowGuide'>Show Guide</a></span></div>
</div>
<div id = 'bottomPanel'>
<div align='right'>
<button id='Ok'>{0}</button>
<button id='Cancel'>{1}</button>
</div>
</div>";
        /// <summary>
        /// The size placeholder lives inside _helpcss, so it can only be replaced after ##HELPCSS##
        /// has been expanded; passing 40, for example, yields bottom: 40px.
        /// </summary>
        public HtmlFormWithHelpGuide(string html, int pixelSizeOfBlockUnderHelpPanel) :
            base(html.Replace("##HELPCSS##", _helpcss).Replace("<!-- ##HELPPANEL## -->",
                string.Format(_helphtml, Localizer.Str("Convert"), Localizer.Str("Cancel")))
                .Replace("##SIZEOFBLOCKUNDERHELPPANEL##", pixelSizeOfBlockUnderHelpPanel.ToString()))
        {
            NetLoc.ParatextLocalizer.Ctrl((Control)this);

        }

        /// <summary>
        /// Hides the Show Guide link while the guide window is open, and GuideFormOnFormClosed
        /// shows it again.
        /// </summary>
        void ShowGuide()
        {
            guideForm = new GuideForm(this, Name, true);
            guideForm.FormClosed += GuideFormOnFormClosed;
            SetHtmlControlVisibleState("linkShowGuide", false);
            AddGuideSteps();
            guideForm.Show(this);
        }

        public void AddGuideSteps()
        {
            HelpDataSet.HelpItemsRow helpItem = HelpManager.Default.FindGuide(Name);
            var xmlAnswerText = HelpManager.Default.WikiToAnswerXml(helpItem.Answer);
            //helpItem.Answer contains an ordered list of guidesteps
            //like this: <guidestep control="viewPsalmsOT" label="1"></guidestep>
            var navigator = (new XPathDocument(new StringReader(xmlAnswerText))).CreateNavigator();

            // Each guidestep's control and label attributes are passed to AddGuideToControl in
            // document order.
            var guideSteps = navigator.Select("//guidestep");
            foreach (XPathNavigator guideStep in guideSteps)
            {
                var controlName = guideStep.GetAttribute("control", "");
                var guideLabel = guideStep.GetAttribute("label", "");
                AddGuideToControl(controlName, guideLabel); 
            }

        }
        void RemoveGuideSteps()
        {
            RemoveGuides(); 
        }

        void GuideFormOnFormClosed(object sender, FormClosedEventArgs formClosedEventArgs)
        {
            RemoveGuideSteps();
            SetHtmlControlVisibleState("linkShowGuide", true);
        }

        public string HelpText
        {
            set
            {
                helpText = value;
            }
        }

        string[] MoreHelpTagsInternal
        {
            get
            {
                return new string[] { "form:" + Name };
            }
        }

        /// <summary>
        /// helpText is read only here, so HelpText has to be set before the control becomes ready.
        /// </summary>
        protected override void OnControlReady()
        {
            SetHtmlElementsInnerText("helpText", helpText);
            var anyGuides = HelpManager.Default.GuidesEnabled && HelpManager.Default.FindGuide(Name) != null;
            SetHtmlControlVisibleState("linkShowGuide", anyGuides);
            if(anyGuides)
            {
                ShowGuide();
            }
            base.OnControlReady();
        }


        /// <summary>
        /// The two checks use Contains and do not depend on each other, and the base handler still
        /// runs for every link.
        /// </summary>
        protected override void OnHtmlLinkClicked(string href)
        {
            if (href.Contains("linkMoreHelp"))
            {
                var newForm = new HelpBrowserForm("", "", this, Name, MoreHelpTagsInternal);
                newForm.Show(ParentForm);
            }
            if (href.Contains("linkShowGuide"))
            {
                ShowGuide();
            }
            base.OnHtmlLinkClicked(href);
        }
    }
}
