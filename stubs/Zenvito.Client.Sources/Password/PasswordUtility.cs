// Stand-in for the client SDK's password utility: reversible encryption of stored passwords, with
// AES under a key of the application's own; the output is a random IV followed by the cipher text.
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace Zenvito.Common.Password
{
    public static class PasswordUtility
    {
        private static readonly byte[] Key = new Rfc2898DeriveBytes("Zenvito.Common.Password", Encoding.UTF8.GetBytes("stored-passwords"), 1000).GetBytes(32);

        public static byte[] EncryptPassword(string password)
        {
            using (var aes = Aes.Create())
            {
                aes.Key = Key;
                aes.GenerateIV();
                using (var output = new MemoryStream())
                {
                    output.Write(aes.IV, 0, aes.IV.Length);
                    using (var crypto = new CryptoStream(output, aes.CreateEncryptor(), CryptoStreamMode.Write))
                    {
                        var bytes = Encoding.UTF8.GetBytes(password ?? string.Empty);
                        crypto.Write(bytes, 0, bytes.Length);
                    }
                    return output.ToArray();
                }
            }
        }

        public static string DecryptPassword(byte[] encrypted)
        {
            using (var aes = Aes.Create())
            {
                aes.Key = Key;
                var iv = new byte[aes.BlockSize / 8];
                Array.Copy(encrypted, iv, iv.Length);
                aes.IV = iv;
                using (var decryptor = aes.CreateDecryptor())
                {
                    var bytes = decryptor.TransformFinalBlock(encrypted, iv.Length, encrypted.Length - iv.Length);
                    return Encoding.UTF8.GetString(bytes);
                }
            }
        }
    }
}
