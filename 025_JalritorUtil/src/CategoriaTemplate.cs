/*
 * Three template categories, numbered from 1, with no description attributes.
 */
namespace Jalritor.Util
{
    public enum CategoriaTemplate
    {
        Marketing = 1,
        Utility = 2,
        Authentication = 3
    }
}
