/*
 * Enumerates kinds of morph types, with None as a separate value.
 */
namespace Linguistics
{
    public enum MorphTypes
    {
        Suffix,
        Affix,
        Prefix,
        None
    }
}
