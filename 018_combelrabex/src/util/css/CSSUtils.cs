namespace com.belrabex.util.css
{
	using System;
	using com.belrabex.std;
	using com.belrabex.common;
	
	/// <summary> Collection of CSS utility functions that will be useful in most platforms.</summary>
	public class CSSUtils
	{
		/// <summary> Converts color from format "#FF0000" to integer 0xFF0000. Also supports 3 char colors such as "#F00" </summary>
		public static int colorToInt(string color)
		{
			// Anything without a leading '#' gives 0, which looks the same as black.
			if (color.Length == 0 || color[0] != '#')
			{
                return 0;
			}
		    int l = color.Length;
			if (l == 4)
			{
				// Short form doubles each digit: "#F0A" becomes "FF00AA".
				color = "" + color[1] + color[1] + color[2] + color[2] + color[3] + color[3];
			}
			else if (l == 7)
			{
				color = color.Substring(1, 6);
			}
			else
			{
				return 0;
			}
			return WInteger.parseHex(color);
		}
		
		/// <summary> Converts color from format 16rFF0000 to "#FF0000". </summary>
		public static string intToColor(int color)
		{
            // Always six hex digits, so 255 gives "#0000FF".
            return "#" + WInteger.toHex(color, 6);
		}
		
		/// <summary> Converts a dimension of the format "20px" to the int 20. </summary>
		public static int pixelsToInt(string pixels)
		{
			// Values without a "px" suffix, such as "2em", give 0.
			if (pixels.Length < 2 || !pixels.Substring(pixels.Length - 2, 2).Equals("px"))
			{
				return 0;
			}
			return Std.parseInt(pixels.Substring(0, pixels.Length - 2));
		}
		
		/// <summary> Converts a CSS "style" attribute from Hashtable format to plain string format. </summary>
		public static string hashToCss(Hash<string> p0)
		{
			if (p0 == null)
				return "";
			StringBuf s = new StringBuf();
			Iterator<string> it = p0.keys();
			while (it.hasNext())
			{
				string k = it.next();
				s.add(k);
				s.add(":");
				s.add(p0.get(k));
				if (it.hasNext())
					s.add(";");
			}
			return s.ToString();
		}
		
		/// <summary> Converts a CSS "style" attribute from plain string format to Hashtable  format.</summary>
		public static Hash<string> cssToHash(string p0)
		{
            Hash<string> h = new Hash<string>();
            string[] sv = p0.Split(';');
            for (int i = 0; i < sv.Length; i++)
            {
                // Only the text before the second ':' is kept as the value, and spaces are not
                // trimmed. "a: b" gives the key "a" with value " b".
                string[] s2 = sv[i].Split(':');
                if (s2.Length >= 2)
                {
                    h.set(s2[0], s2[1]);
                }
            }
			return h;
		}
    }
}
