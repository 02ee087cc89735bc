/*
 * Small integer helpers: max, min, and fixed-width hexadecimal formatting and parsing.
 */
using com.belrabex.std;

namespace com.belrabex.common {

    public class WInteger {
        public static int max(int x, int y) {
            if (x > y) {
                return x;
            } else {
                return y;
            }
        }

        public static int min(int x, int y) {
            if (x < y) {
                return x;
            } else {
                return y;
            }
        }

        /// <summary>
        /// Builds the string from the lowest nibble upward, with at most digits characters, then
        /// left-pads with zeros. toHex(255, 4) gives "00FF", and toHex(0x1234, 2) keeps only "34".
        /// </summary>
        public static string toHex(int x, int digits) {
            string hex = "";
            while (x != 0 && digits-- > 0) {
                int digit = (x & 0xf);
                // 0x30 is '0' and 0x37 + 10 is 'A' in ASCII, so values 10 to 15 print as A to F.
                hex = Std.fromCharCode(digit + (digit >= 10 ? 0x37 : 0x30)) + hex;
                x >>= 4;
            }
            while (digits-- > 0) {
                hex = "0" + hex;
            }
            return hex;
        }

        public static int parseHex(string str) {
            // Hands the text to Std.parseInt with a "0x" prefix added.
            return Std.parseInt("0x" + str);
        }
    }
}
