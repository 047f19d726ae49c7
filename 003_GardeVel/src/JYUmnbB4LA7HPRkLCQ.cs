using System;
using System.Security.Cryptography;
using System.Text;

namespace JYUmnbB4LA7HPRkLCQ
{
    /// <summary>
    /// The value that DWGminer's licence check compares: HMAC-SHA256 of the text, keyed by the key,
    /// as Base64.
    /// </summary>
    internal static class O9hsAw7lstyaofsKbe
    {
        internal static string v(string text, string key)
        {
            using (HMACSHA256 hmac = new HMACSHA256(Encoding.UTF8.GetBytes(key)))
            {
                return Convert.ToBase64String(hmac.ComputeHash(Encoding.UTF8.GetBytes(text)));
            }
        }
    }
}
