/*
 * Contract for objects that update themselves through a CultureHandler.
 */
namespace BrareNex.Common.Localization
{
    public interface ITranslatable
    {
        void Translate(CultureHandler Handler);
    }
}
