/*
 * Converts dynamic values into typed InDesign interfaces: every helper passes its argument to
 * Unwrap and casts what comes back to its declared return type. Because the argument is dynamic,
 * both the Unwrap call and the cast are bound at run time, so an object of the wrong kind fails
 * when the helper runs, not at compile time.
 */
namespace PublishingAssistant
{
    internal static partial class d
    {
        /// <summary>
        /// The JetBrains attribute stops its code analysis from reporting this helper as unused,
        /// even when it finds no direct call to it.
        /// </summary>
        [global::JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.CellStyle c7e(dynamic o)
        {
            // Unwrap's result is dynamic here, so this cast is a run-time conversion: a non-null
            // object that can't be treated as CellStyle throws, while a null result comes back as
            // null.
            return (global::InDesign.CellStyle)Unwrap(o);
        }

        [global::JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.Change c4e(dynamic o)
        {
            return (global::InDesign.Change)Unwrap(o);
        }

        [global::JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.Changes c4es(dynamic o)
        {
            // The collection type gets its own helper, separate from c4e for the single item,
            // because each cast targets exactly one interface.
            return (global::InDesign.Changes)Unwrap(o);
        }

        [global::JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.Character c7r(dynamic o)
        {
            return (global::InDesign.Character)Unwrap(o);
        }

        [global::JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.Characters c7rs(dynamic o)
        {
            return (global::InDesign.Characters)Unwrap(o);
        }

        [global::JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.CharacterStyle c12e(dynamic o)
        {
            return (global::InDesign.CharacterStyle)Unwrap(o);
        }

        [global::JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.CharacterStyles c13s(dynamic o)
        {
            return (global::InDesign.CharacterStyles)Unwrap(o);
        }

        [global::JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.Color c3r(dynamic o)
        {
            return (global::InDesign.Color)Unwrap(o);
        }

        [global::JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.Colors c4s(dynamic o)
        {
            return (global::InDesign.Colors)Unwrap(o);
        }

        [global::JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.Column c4n(dynamic o)
        {
            return (global::InDesign.Column)Unwrap(o);
        }

        [global::JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.Columns c4ns(dynamic o)
        {
            return (global::InDesign.Columns)Unwrap(o);
        }

        [global::JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.Condition c7n(dynamic o)
        {
            return (global::InDesign.Condition)Unwrap(o);
        }

        [global::JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.Conditions c7ns(dynamic o)
        {
            return (global::InDesign.Conditions)Unwrap(o);
        }

        /// <summary>
        /// Splitting the attribute over two lines changes nothing; it works as it does on the
        /// helpers above.
        /// </summary>
        [
            global::JetBrains.Annotations.UsedImplicitlyAttribute]
        public static global::InDesign.Document d6t(dynamic o)
        {
            // The same run-time cast applies, so a non-null object that isn't a Document throws
            // here too.
            return (global::InDesign.Document)Unwrap(o);
        }
    }
}
