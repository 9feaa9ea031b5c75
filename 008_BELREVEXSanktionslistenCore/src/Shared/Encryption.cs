using System;
using System.Security.Cryptography;
using System.Text;

namespace BELREVEX.Sanktionslisten.Core.Shared
{
    /// <summary>
    /// Protects secrets of the configuration, such as the download password, for the current user
    /// (Data Protection API) and stores them as Base64.
    /// </summary>
    public static class Encryption
    {
        public static string Encrypt(string value)
        {
            if (string.IsNullOrEmpty(value)) return string.Empty;
            var data = ProtectedData.Protect(Encoding.UTF8.GetBytes(value), null, DataProtectionScope.CurrentUser);
            return Convert.ToBase64String(data);
        }

        public static string Decrypt(string value)
        {
            if (string.IsNullOrEmpty(value)) return string.Empty;
            var data = ProtectedData.Unprotect(Convert.FromBase64String(value), null, DataProtectionScope.CurrentUser);
            return Encoding.UTF8.GetString(data);
        }
    }
}
