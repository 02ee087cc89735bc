/*
 * Lowercase hex MD5 digest of a string, 32 characters, two per byte.
 */
using System.Text;
using System.Security.Cryptography;

namespace com.belrabex.std
{
	public class Md5
	{
		public static string encode(string content) {
			// Bytes come from Encoding.Default, so the digest of non-ASCII text depends on the
			// platform's default encoding.
			byte[] bytes = System.Text.Encoding.Default.GetBytes(content);
			try {
				MD5CryptoServiceProvider md5Hasher = new MD5CryptoServiceProvider();
				byte[] hashedBytes = md5Hasher.ComputeHash(bytes);
				string result = "";
				foreach(byte b in hashedBytes) {
					// Bytes below 16 get a leading zero, so 0x0a becomes "0a".
					if(b < 16) result = result + "0" + b.ToString("x");
					else result += b.ToString("x");
				}
				return result;
			} catch {
				throw;
			}
		}
	}
}
