/*
 * Internal static runtime helper holding an initialization flag and an Initialize method.
 */
namespace Belrevex.HR.Core.Runtime
{
    internal class RuntimeHelper
    {
        private static bool initialized;

        internal static void Initialize()
        {
        }
    }
}
