using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace Belrevex.Essentials.crypto
{
    /// <summary>
    /// Encrypts stored secrets (passwords in settings) with AES-256-CBC and an HMAC-SHA256 over IV and
    /// cipher text. The IV is derived from the text (an HMAC of it), so one text always gives the same
    /// encrypted form under one key and settings holding it compare equal. The key is this installation's own: 64 random bytes in a key file, created on
    /// first use (path from the environment variable BELREVEX_ESSENTIALS_KEYFILE, else
    /// the user's application data folder). Null and empty strings pass through unchanged.
    /// </summary>
    public static class StringCrypto
    {
        private static readonly Lazy<byte[]> key = new Lazy<byte[]>(LoadKey);

        public static string EncryptString(this string text)
        {
            if (string.IsNullOrEmpty(text)) return text;
            using (var aes = Aes.Create())
            {
                aes.Key = EncKey();
                byte[] plain = Encoding.UTF8.GetBytes(text);
                byte[] iv = new byte[16];
                Buffer.BlockCopy(Mac(plain), 0, iv, 0, 16);
                aes.IV = iv;
                byte[] cipher;
                using (var enc = aes.CreateEncryptor())
                    cipher = enc.TransformFinalBlock(plain, 0, plain.Length);
                byte[] body = Concat(aes.IV, cipher);
                return Convert.ToBase64String(Concat(body, Mac(body)));
            }
        }

        public static string DecryptString(this string text)
        {
            if (string.IsNullOrEmpty(text)) return text;
            byte[] data = Convert.FromBase64String(text);
            if (data.Length < 16 + 16 + 32) throw new CryptographicException("Invalid encrypted text.");
            byte[] body = new byte[data.Length - 32];
            Buffer.BlockCopy(data, 0, body, 0, body.Length);
            byte[] mac = Mac(body);
            int diff = 0;
            for (int i = 0; i < 32; i++) diff |= mac[i] ^ data[body.Length + i];
            if (diff != 0) throw new CryptographicException("Encrypted text was altered or uses another key.");
            using (var aes = Aes.Create())
            {
                aes.Key = EncKey();
                byte[] iv = new byte[16];
                Buffer.BlockCopy(body, 0, iv, 0, 16);
                aes.IV = iv;
                using (var dec = aes.CreateDecryptor())
                    return Encoding.UTF8.GetString(dec.TransformFinalBlock(body, 16, body.Length - 16));
            }
        }

        private static byte[] EncKey()
        {
            byte[] k = new byte[32];
            Buffer.BlockCopy(key.Value, 0, k, 0, 32);
            return k;
        }

        private static byte[] Mac(byte[] body)
        {
            byte[] k = new byte[32];
            Buffer.BlockCopy(key.Value, 32, k, 0, 32);
            using (var hmac = new HMACSHA256(k)) return hmac.ComputeHash(body);
        }

        private static byte[] Concat(byte[] a, byte[] b)
        {
            byte[] r = new byte[a.Length + b.Length];
            Buffer.BlockCopy(a, 0, r, 0, a.Length);
            Buffer.BlockCopy(b, 0, r, a.Length, b.Length);
            return r;
        }

        private static byte[] LoadKey()
        {
            string path = Environment.GetEnvironmentVariable("BELREVEX_ESSENTIALS_KEYFILE");
            if (string.IsNullOrEmpty(path))
                path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Belrevex", "Essentials", "crypto.key");
            if (File.Exists(path))
            {
                byte[] stored = File.ReadAllBytes(path);
                if (stored.Length == 64) return stored;
                throw new CryptographicException("Invalid key file: " + path);
            }
            byte[] fresh = new byte[64];
            using (var rng = RandomNumberGenerator.Create()) rng.GetBytes(fresh);
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(path)));
            File.WriteAllBytes(path, fresh);
            return fresh;
        }
    }
}
