/*
 * Enumerates five kinds of ID, from None to two Tan-based kinds.
 */
namespace renralin.core.FSQL
{
    public enum IDType
    {
        None, AutoIncrement, Uniqueidentifier, abxTan, sageTan
    }
}
