/*
 * Declares an empty class with no fields, properties or methods.
 */
namespace Fit.Fin.Ockto.Client.Builder
{
    public class SessionResponseBuilder
    {
    }
}
