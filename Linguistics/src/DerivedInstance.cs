/*
 * Marks an instance derived from another, exposing that origin instance.
 */
namespace Linguistics
{
    public interface DerivedInstance
    {
        Instance OriginInstance { get; }
    }
}
