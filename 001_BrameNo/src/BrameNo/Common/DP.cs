/*
 * Encrypts and decrypts strings with the Windows data protection API, taking clear text as UTF-8
 * and returning ciphertext as Base64. A value from Protect comes back from Unprotect only with the
 * same entropy and scope, and by default only under the same user account.
 */
using System;
using System.Security.Cryptography;
using System.Text;

namespace BrameNo.Common
{
    public static class DP
    {
        public static string Protect(string clearText, string optionalEntropy = null, DataProtectionScope scope = DataProtectionScope.CurrentUser)
        {
            if (clearText == null) throw new ArgumentNullException("clearText");

            byte[] clearBytes = Encoding.UTF8.GetBytes(clearText);
            // Null and empty entropy both mean no entropy, so either can unprotect the other's
            // output.
            byte[] entropyBytes = string.IsNullOrEmpty(optionalEntropy) ? null : Encoding.UTF8.GetBytes(optionalEntropy);
            byte[] encryptedBytes = ProtectedData.Protect(clearBytes, entropyBytes, scope);

            return Convert.ToBase64String(encryptedBytes);
        }

        public static string Unprotect(string encryptedText, string optionalEntropy = null, DataProtectionScope scope = DataProtectionScope.CurrentUser)
        {
            if (encryptedText == null) throw new ArgumentNullException("encryptedText");

            // Convert.FromBase64String throws FormatException for text that is not valid Base64,
            // so nothing is decrypted in that case.
            byte[] encryptedBytes = Convert.FromBase64String(encryptedText);
            byte[] entropyBytes = string.IsNullOrEmpty(optionalEntropy) ? null : Encoding.UTF8.GetBytes(optionalEntropy);
            byte[] clearBytes = ProtectedData.Unprotect(encryptedBytes, entropyBytes, scope);

            return Encoding.UTF8.GetString(clearBytes);
        }
    }
}
