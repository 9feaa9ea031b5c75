namespace System.Runtime.CompilerServices
{
    /// <summary>
    /// Lets the compiler build records for .NET Framework, which lacks this type.
    /// </summary>
    internal static class IsExternalInit
    {
    }
}
