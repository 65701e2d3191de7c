namespace PublishingAssistant
{
   public static partial class d
   {
      /// <summary>
      /// Each helper here takes a loosely typed object, runs it through Unwrap and returns it as
      /// one InDesign type, so callers holding a late-bound reference get typed member access back.
      /// </summary>
      public static InDesign.CellStyle c7e(object o)
      {
         // The dynamic cast defers choosing the Unwrap overload to run time, using the argument's
         // actual type instead of its declared type object; if the result cannot be converted to
         // CellStyle, the cast throws at run time rather than returning null.
         return (InDesign.CellStyle) Unwrap((dynamic) o);
      }

      public static InDesign.Change c4e(object o)
      {
         return (InDesign.Change) Unwrap((dynamic) o);
      }

      public static InDesign.Changes c4es(object o)
      {
         return (InDesign.Changes) Unwrap((dynamic) o);
      }

      public static InDesign.Character c7r(object o)
      {
         return (InDesign.Character) Unwrap((dynamic) o);
      }

      public static InDesign.Characters c7rs(object o)
      {
         // Collection types such as Characters go through the same conversion as single items.
         return (InDesign.Characters) Unwrap((dynamic) o);
      }

      public static InDesign.CharacterStyle c12e(object o)
      {
         return (InDesign.CharacterStyle) Unwrap((dynamic) o);
      }

      public static InDesign.CharacterStyles c13s(object o)
      {
         return (InDesign.CharacterStyles) Unwrap((dynamic) o);
      }

      public static InDesign.Color c3r(object o)
      {
         return (InDesign.Color) Unwrap((dynamic) o);
      }

      public static InDesign.Colors c4s(object o)
      {
         return (InDesign.Colors) Unwrap((dynamic) o);
      }

      public static InDesign.Column c4n(object o)
      {
         return (InDesign.Column) Unwrap((dynamic) o);
      }

      public static InDesign.Columns c4ns(object o)
      {
         return (InDesign.Columns) Unwrap((dynamic) o);
      }

      public static InDesign.Condition c7n(object o)
      {
         return (InDesign.Condition) Unwrap((dynamic) o);
      }

      public static InDesign.Conditions c7ns(object o)
      {
         return (InDesign.Conditions) Unwrap((dynamic) o);
      }

      public static InDesign.Document d6t(object o)
      {
         // The same pattern, applied to the document type.
         return (InDesign.Document) Unwrap((dynamic) o);
      }
   }
}
