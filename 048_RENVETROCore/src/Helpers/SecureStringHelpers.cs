/*
 * Compares passwords held in SecureString, either with each other or with a plain string. Each
 * comparison copies the secure contents into an unmanaged BSTR and reads it one UTF-16 unit at a
 * time. It ORs the XOR of every pair into one value, so the loop covers the whole length instead
 * of stopping at the first mismatch. The copies are zeroed and freed in finally.
 * ToDisposableString only wraps a SecureString in DisposableString.
 */
namespace RENVETRO.Core.Helpers
{
    using System;
    using System.Runtime.InteropServices;
    using System.Security;
    using RENVETRO.Services.Interfaces.PasswordSession;

    public sealed class SecureStringHelpers
    {
        public static DisposableString ToDisposableString(SecureString secureString)
        {
            return new DisposableString(secureString);
        }

        /// <summary>
        /// Two nulls count as equal; a null and a non-null do not.
        /// </summary>
        public static bool ComparePasswords(SecureString first, SecureString second)
        {
            if (first == null || second == null)
            {
                return first == second;
            }

            // A length mismatch returns at once, before anything is copied out.
            if (first.Length != second.Length)
            {
                return false;
            }

            // Zero-initialised so that finally frees only the buffers that were actually
            // allocated.
            var ptrFirst = IntPtr.Zero;
            var ptrSecond = IntPtr.Zero;

            try
            {
                ptrFirst = Marshal.SecureStringToBSTR(first);
                ptrSecond = Marshal.SecureStringToBSTR(second);

                // Offsets are in bytes, so char i sits at i * 2; for example, the third char is
                // read at byte 4.
                var charSize = sizeof(char);
                var diff = 0;

                for (var i = 0; i < first.Length; i++)
                {
                    var charFirst = Marshal.ReadInt16(ptrFirst, i * charSize);
                    var charSecond = Marshal.ReadInt16(ptrSecond, i * charSize);
                    // Any differing bit leaves diff nonzero; for example, 'a' (0x61) against 'b'
                    // (0x62) adds 0x03.
                    diff |= charFirst ^ charSecond;
                }

                return diff == 0;
            }
            finally
            {
                if (ptrFirst != IntPtr.Zero)
                {
                    Marshal.ZeroFreeBSTR(ptrFirst);
                }

                if (ptrSecond != IntPtr.Zero)
                {
                    Marshal.ZeroFreeBSTR(ptrSecond);
                }
            }
        }

        public static bool CompareSecureStringWithPlain(SecureString secure, string plain)
        {
            if (secure == null || plain == null)
            {
                // Both null counts as equal, the same rule ComparePasswords uses.
                return secure == null && plain == null;
            }

            if (secure.Length != plain.Length)
            {
                return false;
            }

            var ptrSecure = IntPtr.Zero;

            try
            {
                ptrSecure = Marshal.SecureStringToBSTR(secure);
                var charSize = sizeof(char);
                var diff = 0;

                for (var i = 0; i < secure.Length; i++)
                {
                    // Cast to char so the XOR with plain[i] compares the same 16-bit units.
                    var charSecure = (char)Marshal.ReadInt16(ptrSecure, i * charSize);
                    diff |= charSecure ^ plain[i];
                }

                return diff == 0;
            }
            finally
            {
                // Only the unmanaged copy is zeroed and freed; the plain string is left to the
                // garbage collector.
                if (ptrSecure != IntPtr.Zero)
                {
                    Marshal.ZeroFreeBSTR(ptrSecure);
                }
            }

        }
    }
}
