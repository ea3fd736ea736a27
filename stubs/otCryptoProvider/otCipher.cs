// Stand-in for the maker's otCryptoProvider.otCipher (not to be had): encrypts and decrypts strings
// with AES-256-CBC (random IV per value) and an HMAC-SHA256 tag, written as Base64(IV | cipher | tag).
// The key is derived (PBKDF2) from a pass phrase read from, in order: the environment variable
// OTCIPHER_KEY, the appSettings key "otCipherKey" of the running program, else DefaultPassPhrase.
// Values written by the maker's own library can't be read by this stand-in (DecryptString throws).
using System;
using System.Configuration;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace otCryptoProvider
{
    public static class otCipher
    {
        public const string KeyVariable = "OTCIPHER_KEY";
        public const string KeySetting = "otCipherKey";
        public const string DefaultPassPhrase = "otCipher stand-in key (this machine)";

        private static readonly byte[] Salt = Encoding.ASCII.GetBytes("otCryptoProvider.otCipher");
        private const int IvLength = 16, TagLength = 32;

        public static string EncryptString(string plainText)
        {
            if (plainText == null) throw new ArgumentNullException(nameof(plainText));
            byte[] encKey, macKey;
            DeriveKeys(out encKey, out macKey);
            using (var aes = Aes.Create())
            {
                aes.Key = encKey;
                aes.GenerateIV();
                byte[] data = Encoding.UTF8.GetBytes(plainText);
                byte[] cipher;
                using (var enc = aes.CreateEncryptor())
                    cipher = enc.TransformFinalBlock(data, 0, data.Length);
                var body = new MemoryStream();
                body.Write(aes.IV, 0, IvLength);
                body.Write(cipher, 0, cipher.Length);
                byte[] tag;
                using (var hmac = new HMACSHA256(macKey))
                    tag = hmac.ComputeHash(body.ToArray());
                body.Write(tag, 0, TagLength);
                return Convert.ToBase64String(body.ToArray());
            }
        }

        public static string DecryptString(string cipherText)
        {
            if (cipherText == null) throw new ArgumentNullException(nameof(cipherText));
            byte[] all = Convert.FromBase64String(cipherText);
            if (all.Length < IvLength + 16 + TagLength) throw new CryptographicException("Not an otCipher value.");
            byte[] encKey, macKey;
            DeriveKeys(out encKey, out macKey);
            int bodyLength = all.Length - TagLength;
            byte[] expected;
            using (var hmac = new HMACSHA256(macKey))
                expected = hmac.ComputeHash(all, 0, bodyLength);
            int diff = 0;
            for (int i = 0; i < TagLength; i++) diff |= expected[i] ^ all[bodyLength + i];
            if (diff != 0) throw new CryptographicException("The value was not encrypted with this key.");
            using (var aes = Aes.Create())
            {
                aes.Key = encKey;
                var iv = new byte[IvLength];
                Array.Copy(all, iv, IvLength);
                aes.IV = iv;
                using (var dec = aes.CreateDecryptor())
                {
                    byte[] plain = dec.TransformFinalBlock(all, IvLength, bodyLength - IvLength);
                    return Encoding.UTF8.GetString(plain);
                }
            }
        }

        private static void DeriveKeys(out byte[] encKey, out byte[] macKey)
        {
            using (var kdf = new Rfc2898DeriveBytes(PassPhrase(), Salt, 10000))
            {
                encKey = kdf.GetBytes(32);
                macKey = kdf.GetBytes(32);
            }
        }

        private static string PassPhrase()
        {
            string key = Environment.GetEnvironmentVariable(KeyVariable);
            if (string.IsNullOrEmpty(key)) key = ConfigurationManager.AppSettings[KeySetting];
            return string.IsNullOrEmpty(key) ? DefaultPassPhrase : key;
        }
    }
}
