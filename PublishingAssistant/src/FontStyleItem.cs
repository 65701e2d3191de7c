/*
 * Holds the descriptive strings of one font together with an index, where -1 means the item is not
 * usable. One constructor reads these strings from a live InDesign font through COM. In that
 * constructor, fonts that are not installed or substituted are skipped, and two specific COM error
 * codes are tolerated while all other COM errors are rethrown. The other constructor takes
 * explicit values, and Clone uses it to copy an item under a new index. Equals and GetHashCode
 * compare by value over all nine fields, so the same font at two indexes gives two distinct keys.
 */
using System.Diagnostics;

namespace PublishingAssistant
{
    /// <summary>
    /// This is to extend regular FontStyleItem with the additional data needed for the PlaceholderReplaceForm.
    /// </summary>
    public class FontStyleItem
    {
        /// <summary>
        /// Compared with COMException.ErrorCode while reading font properties; only these two codes
        /// are tolerated, and any other COM error is rethrown.
        /// </summary>
        private const int LocationNotAvailableErrorCode = 15875;
        private const int PropertyDoesNotApplyErrorCode = 15882;

        /// <summary>
        /// All strings default to empty, so a property that cannot be read stays empty rather than
        /// null.
        /// </summary>
        public string Name = "";
        public string FileName = "";
        public string FontFamily = "";
        public string FullName = "";
        public string FullNameNative = "";
        public string FontStyleName = "";
        public string FontStyleNameNative = "";
        public string PlatformName = "";
        /// <summary>
        /// -1 marks an unusable item: a font that is neither installed nor substituted, or one
        /// rejected by the check at the end of the InDesign constructor.
        /// </summary>
        public int IDIndex = -1;

        public FontStyleItem()
        {
        }

        public override string ToString()
        {
            return "Name: " + Name + "; FileName: " + FileName + "; Family: " + FontFamily + "; FullName: " + FullName + ": FullNameNative: " + FullNameNative + "; StyleName: " + FontStyleName + "; StyleNameNative: " + FontStyleNameNative + "; PlatformName: " + PlatformName + "; Index: " + IDIndex;
        }
        
        /// <summary>
        /// Each property of the live font is read in its own guard because one property can fail
        /// through COM while the rest succeed; a failed Location with the tolerated code becomes
        /// "Not available", while other tolerated failures are traced and leave the field empty.
        /// </summary>
        public FontStyleItem(InDesign.Font font, int index)
        {
            // Only installed or substituted fonts are used.
            if ((InDesign.idFontStatus)font.Status != InDesign.idFontStatus.idInstalled
                && (InDesign.idFontStatus)font.Status != InDesign.idFontStatus.idSubstituted
                )
            {
                // Returns before any property is read, so such an item keeps only empty strings
                // and index -1.
                IDIndex = -1;
                return;
            }

            Name = font.Name;
            try
            {
                FileName = font.Location;
            }
            catch (System.Runtime.InteropServices.COMException e)
            {
                // Any other error code is rethrown, so callers still see COM failures other than
                // the tolerated one.
                if (e.ErrorCode == LocationNotAvailableErrorCode)
                    FileName = "Not available";
                else
                    throw;
            }
            // Name and FontFamily are read without a guard, so any COM error on them propagates to
            // the caller.
            FontFamily = font.FontFamily;
            try
            {
                FullName = font.FullName;
            }
            catch (System.Runtime.InteropServices.COMException e)
            {
                if (e.ErrorCode == PropertyDoesNotApplyErrorCode)
                    Trace.TraceInformation("### Font \"{0}\" does not have a FullName.", Name);
                else
                    throw;
            }
            try
            {
                FullNameNative = font.FullNameNative;
            }
            catch (System.Runtime.InteropServices.COMException e)
            {
                if (e.ErrorCode == PropertyDoesNotApplyErrorCode)
                    Trace.TraceInformation("### Font \"{0}\" does not have a FullNameNative.", Name);
                else
                    throw;
            }
            try
            {
                FontStyleName = font.FontStyleName;
            }
            catch (System.Runtime.InteropServices.COMException e)
            {
                if (e.ErrorCode == PropertyDoesNotApplyErrorCode)
                    Trace.TraceInformation("### Font \"{0}\" does not have a FontStyleName.", Name);
                else
                    throw;
            }
            try
            {
                FontStyleNameNative = font.FontStyleNameNative;
            }
            catch (System.Runtime.InteropServices.COMException e)
            {
                if (e.ErrorCode == PropertyDoesNotApplyErrorCode)
                    Trace.TraceInformation("### Font \"{0}\" does not have a FontStyleNameNative.", Name);
                else
                    throw;
            }
            try
            {
                PlatformName = font.PlatformName;
            }
            catch (System.Runtime.InteropServices.COMException e)
            {
                if (e.ErrorCode == PropertyDoesNotApplyErrorCode)
                    Trace.TraceInformation("### Font \"{0}\" does not have a PlatformName.", Name);
                else
                    throw;
            }
            
            var impossibleRegex = @"";
            
            if (System.Text.RegularExpressions.Regex.IsMatch(Name + FileName + FontFamily + FullName + FullNameNative + FontStyleName + FontStyleNameNative + PlatformName, impossibleRegex))
            {
                Trace.TraceInformation("### Font {0} at {1} is probably corrupted.", Name, FileName);
                
                // mark this as a bad font
                IDIndex = -1;
                return;
            }
            // Reached only if neither of the earlier returns was taken.
            IDIndex = index;
        }

        /// <summary>
        /// Copies the values exactly as given, including null strings, and does not check font
        /// status.
        /// </summary>
        public FontStyleItem(string name, string fileName, string fontFamily, string fullName, string fullNameNative, string fontStyleName, string fontStyleNameNative, string platformName, int idIndex)
        {
            Name = name;
            FileName = fileName;
            FontFamily = fontFamily;
            FullName = fullName;
            FullNameNative = fullNameNative;
            FontStyleName = fontStyleName;
            FontStyleNameNative = fontStyleNameNative;
            PlatformName = platformName;
            IDIndex = idIndex;
        }

        /// <summary>
        /// Create another copy of this FontStyleItem.
        /// </summary>
        /// <returns></returns>
        public FontStyleItem Clone(int newIndex)
        {
            // The copy has the same strings but the given index, so it is unequal to the original
            // unless newIndex equals IDIndex.
            return new FontStyleItem(Name, FileName, FontFamily, FullName, FullNameNative, FontStyleName,
                FontStyleNameNative, PlatformName, newIndex);
        }
        
        /// <summary>
        /// Two FontStyleItem records will test equal if all the strings and the index are equal.
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public override bool Equals(object obj)
        {
            if (obj == null)
            {
                return false;
            }
            if (ReferenceEquals(this, obj))
            {
                return true;
            }
            // Requires an exact type match, so an instance of a derived type never equals a plain
            // FontStyleItem.
            if (obj.GetType() != GetType())
            {
                return false;
            }
            var other = obj as FontStyleItem;
            // String comparison here is ordinal and case-sensitive, and IDIndex is included, so
            // two items for the same font at different indexes are unequal.
            return other != null && Name == other.Name && FileName == other.FileName && FontFamily == other.FontFamily && FullName == other.FullName && FullNameNative == other.FullNameNative && FontStyleName == other.FontStyleName && FontStyleNameNative == other.FontStyleNameNative && PlatformName == other.PlatformName && IDIndex == other.IDIndex;
        }

        public override int GetHashCode()
        {
            // unchecked lets the multiplication by 397 wrap on overflow instead of throwing in a
            // checked build; the same nine fields as Equals are mixed in, in order, so equal items
            // always hash alike.
            unchecked
            {
                // The null checks matter because the public fields and the nine-argument
                // constructor can hold null, unlike the empty-string defaults.
                var hashCode = Name != null ? Name.GetHashCode() : 0;
                hashCode = ( hashCode * 397 ) ^ ( FileName != null ? FileName.GetHashCode() : 0 );
                hashCode = ( hashCode * 397 ) ^ ( FontFamily != null ? FontFamily.GetHashCode() : 0 );
                hashCode = ( hashCode * 397 ) ^ ( FullName != null ? FullName.GetHashCode() : 0 );
                hashCode = ( hashCode * 397 ) ^ ( FullNameNative != null ? FullNameNative.GetHashCode() : 0 );
                hashCode = ( hashCode * 397 ) ^ ( FontStyleName != null ? FontStyleName.GetHashCode() : 0 );
                hashCode = ( hashCode * 397 ) ^ ( FontStyleNameNative != null ? FontStyleNameNative.GetHashCode() : 0 );
                hashCode = ( hashCode * 397 ) ^ ( PlatformName != null ? PlatformName.GetHashCode() : 0 );
                hashCode = ( hashCode * 397 ) ^ IDIndex;
                return hashCode;
            }
        }
    }
}
