// Stand-in for the reports library's Crypto. Decrypt takes Base64 text holding a 16-byte salt, a
// 16-byte IV and the AES-256 cipher text (CBC, PKCS7) of the UTF-8 plain text, under a key derived
// from the password with PBKDF2 (HMAC-SHA1, 1000 iterations).
using System;
using System.Security.Cryptography;
using System.Text;

namespace Dranetia.DSReports
{
    public static class Crypto
    {
        public static string Decrypt(string cipherText, string password)
        {
            byte[] data = Convert.FromBase64String(cipherText);
            byte[] salt = new byte[16], iv = new byte[16];
            Array.Copy(data, 0, salt, 0, 16);
            Array.Copy(data, 16, iv, 0, 16);
            using (var aes = Aes.Create())
            using (var keys = new Rfc2898DeriveBytes(password, salt, 1000))
            {
                aes.Key = keys.GetBytes(32);
                aes.IV = iv;
                using (var decryptor = aes.CreateDecryptor())
                    return Encoding.UTF8.GetString(decryptor.TransformFinalBlock(data, 32, data.Length - 32));
            }
        }
    }
}
