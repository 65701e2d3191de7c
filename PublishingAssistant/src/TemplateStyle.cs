/*
 * Holds style data for templates: a TemplateStyle maps string keys to TemplateStyleFeature
 * entries, each with a name and current and original string values, plus a flag set at
 * construction. Both classes only store what their constructors receive, and the dictionary starts
 * empty.
 */
using System.Collections.Generic;

namespace PublishingAssistant
{
    public class TemplateStyle
    {
        public Dictionary<string, TemplateStyleFeature> Features;
        public bool NotInOriginal;

        public TemplateStyle(bool notInOriginal)
        {
            Features = new Dictionary<string, TemplateStyleFeature>();
            NotInOriginal = notInOriginal;
        }
    }

    public class TemplateStyleFeature
    {
        public string Name;
        public string Current;
        public string Original;

        /// <summary>
        /// 
        /// </summary>
        /// <param name="name"></param>
        /// <param name="current"></param>
        /// <param name="original"></param>
        public TemplateStyleFeature(string name, string current, string original)
        {
            Name = name;
            Current = current;
            Original = original;
        }
    }
}
