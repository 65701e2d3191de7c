namespace PublishingAssistant.Properties {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal partial class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if ((resourceMan == null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("PublishingAssistant.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static System.Drawing.Bitmap ArrowDown {
            get {
                object obj = ResourceManager.GetObject("ArrowDown", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ArrowLeft {
            get {
                object obj = ResourceManager.GetObject("ArrowLeft", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ArrowRight {
            get {
                object obj = ResourceManager.GetObject("ArrowRight", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap ArrowUp {
            get {
                object obj = ResourceManager.GetObject("ArrowUp", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap BrokenChain {
            get {
                object obj = ResourceManager.GetObject("BrokenChain", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap Chain {
            get {
                object obj = ResourceManager.GetObject("Chain", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to td.o-iframe_standard_r {
        ///	float: right;
        ///}
        ///
        ///td.o-iframe_standard_l {
        ///	float: left;
        ///}
        ///
        ///p.f_r {
        ///	clear: right;
        ///    page-break-after: auto;
        ///}
        ///
        ///p.f_l {
        ///	clear: left;
        ///    page-break-after: auto;
        ///}
        ///
        ///p.f_fen_leftcol {
        ///  text-align:left;
        ///}
        ///
        ///p.f_fen_rightcol {
        ///	text-align:right;
        ///}
        ///
        ///p.f_OnlyStudyBible {
        ///  margin-bottom:0pt;
        ///  margin-left:0pt;
        ///  margin-right:0pt;
        ///  margin-top:0pt;
        ///  page-break-after:avoid;
        ///}
        ///
        ///p.o-Frame_StudyBible {
        ///	display:block;
        ///	border-bottom:0.05pt solid black;
        ///  ma [rest of string was truncated]&quot;;.
        /// </summary>
        internal static string FrameDefinitionsCss {
            get {
                return ResourceManager.GetString("FrameDefinitionsCss", resourceCulture);
            }
        }
        
        internal static System.Drawing.Icon PA6 {
            get {
                object obj = ResourceManager.GetObject("PA6", resourceCulture);
                return ((System.Drawing.Icon)(obj));
            }
        }
        
        internal static System.Drawing.Bitmap PA6_SplashScreen {
            get {
                object obj = ResourceManager.GetObject("PA6_SplashScreen", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }
    }
}
