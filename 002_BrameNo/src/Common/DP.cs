/*
 * Encrypts and decrypts strings with Windows DPAPI through ProtectedData and carries the
 * ciphertext as Base64 text. Unprotect reverses Protect only when it is given the same entropy
 * string and scope that Protect used.
 */
using System;
using System.Security.Cryptography;
using System.Text;

namespace BrameNo.Common
{
    public static class DP
    {
        public static string Protect(string clearText, string optionalEntropy = null,
            DataProtectionScope scope = DataProtectionScope.CurrentUser)
        {
            if (clearText == null) throw new ArgumentNullException("clearText");

            var clearBytes = Encoding.UTF8.GetBytes(clearText);
            // An empty entropy string is treated like null, so text protected with "" can be
            // unprotected with null.
            var entropyBytes = string.IsNullOrEmpty(optionalEntropy) ? null : Encoding.UTF8.GetBytes(optionalEntropy);

            var encryptedBytes = ProtectedData.Protect(clearBytes, entropyBytes, scope);
            return Convert.ToBase64String(encryptedBytes);
        }

        public static string Unprotect(string encryptedText, string optionalEntropy = null,
            DataProtectionScope scope = DataProtectionScope.CurrentUser)
        {
            if (encryptedText == null) throw new ArgumentNullException("encryptedText");

            // Input that is not valid Base64 throws FormatException here, before any decryption is
            // tried.
            var encryptedBytes = Convert.FromBase64String(encryptedText);
            var entropyBytes = string.IsNullOrEmpty(optionalEntropy) ? null : Encoding.UTF8.GetBytes(optionalEntropy);
            var clearBytes = ProtectedData.Unprotect(encryptedBytes, entropyBytes, scope);

            return Encoding.UTF8.GetString(clearBytes);
        }
    }
}
