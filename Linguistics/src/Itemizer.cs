/*
 * Contract for a step that itemizes into a given catalog set.
 */
namespace Linguistics
{
    public interface Itemizer
    {
        void Itemize(CatalogSet catalogSet);
    }
}
