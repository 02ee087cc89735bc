/*
 * Holds the layout attributes of one formula operator: its form, its boolean flags, its line-break
 * style, and its left and right spacing, each spacing stored as a small integer level. An instance
 * starts either with defaults or as a copy of another instance. Spacing goes in and out as
 * named-space strings through a pair of private converters. merge lays one attribute set over
 * another by taking only the fields where an overwrite set differs from a base set. No values are
 * checked, so ints outside the constant ranges are stored as given.
 */
using System;
using com.belrabex.editor.i18n;
using com.belrabex.editor.model;

namespace com.belrabex.editor.formula
{
	public class OperatorAttributes
	{
		
		/// <summary>
		/// Values for form.
		/// </summary>
		public const int FORM_PREFIX = 0;
		public const int FORM_INFIX = 1;
		public const int FORM_POSTFIX = 2;
		
		/// <summary>
		/// Values for linebreakstyle.
		/// </summary>
		public const int LINEBREAKSTYLE_BEFORE = 0;
		public const int LINEBREAKSTYLE_AFTER = 1;
		public const int LINEBREAKSTYLE_DUPLICATE = 2;
		
		/// <summary>
		/// Spacing levels from none to thickest, stored in lspace and rspace and mapped to and from
		/// the string constants below.
		/// </summary>
		public const int SPACE_NONE = 0;
		public const int SPACE_VERYVERYTHIN = 1;
		public const int SPACE_VERYTHIN = 2;
		public const int SPACE_THIN = 3;
		public const int SPACE_MEDIUM = 4;
		public const int SPACE_THICK = 5;
		public const int SPACE_VERYTHICK = 6;
		public const int SPACE_VERYVERYTHICK = 7;
		
		public const string SPACE_VERYVERYTHIN_STR = "veryverythinmathspace";
		
		public const string SPACE_VERYTHIN_STR = "verythinmathspace";
		
		public const string SPACE_THIN_STR = "thinmathspace";
		
		public const string SPACE_MEDIUM_STR = "mediummathspace";
		
		public const string SPACE_THICK_STR = "thickmathspace";
		
		public const string SPACE_VERYTHICK_STR = "verythickmathspace";
		
		public const string SPACE_VERYVERYTHICK_STR = "veryverythickmathspace";

		public int form;
		
		public bool accent;
		
		public bool fence;
		
		public bool largeop;
		
		public int linebreakstyle;
		
		public bool moveablelimits;
		
		public bool separator;
		
		public bool stretchy;
		
		public bool symmetric;
		
		/// <summary>
		/// Holds a SPACE_ level, not a length; read it as text through getLspace.
		/// </summary>
		public int lspace;
		
		public int rspace;
		
		/// <summary>
		/// A null argument gives the defaults: prefix form, break before, symmetric set, other
		/// flags cleared, and thick space on both sides. Otherwise all eleven fields are copied,
		/// and since they are all value types the copy shares nothing with its source.
		/// </summary>
		public OperatorAttributes(OperatorAttributes copy)
		{
			if (copy == null)
			{
				form = FORM_PREFIX;
				accent = false;
				fence = false;
				largeop = false;
				linebreakstyle = LINEBREAKSTYLE_BEFORE;
				moveablelimits = false;
				separator = false;
				stretchy = false;
				symmetric = true;
				lspace = SPACE_THICK;
				rspace = SPACE_THICK;
			}
			else
			{
				form = copy.form;
				accent = copy.accent;
				fence = copy.fence;
				largeop = copy.largeop;
				linebreakstyle = copy.linebreakstyle;
				moveablelimits = copy.moveablelimits;
				separator = copy.separator;
				stretchy = copy.stretchy;
				symmetric = copy.symmetric;
				lspace = copy.lspace;
				rspace = copy.rspace;
			}
		}
		
		
		public string getLspace()
		{
			return getStringSpace(lspace);
		}
		
		public string getRspace()
		{
			return getStringSpace(rspace);
		}
		
		/// <summary>
		/// Any level outside 1 to 7 also falls to "0", so both SPACE_NONE and an out-of-range 9
		/// give "0".
		/// </summary>
		private string getStringSpace(int space)
		{
			switch (space)
			{				
				
				case OperatorAttributes.SPACE_VERYVERYTHIN: 
					return SPACE_VERYVERYTHIN_STR;
				
				
				case OperatorAttributes.SPACE_VERYTHIN: 
					return SPACE_VERYTHIN_STR;
				
				
				case OperatorAttributes.SPACE_THIN: 
					return SPACE_THIN_STR;
				
				
				case OperatorAttributes.SPACE_MEDIUM: 
					return SPACE_MEDIUM_STR;
				
				
				case OperatorAttributes.SPACE_THICK: 
					return SPACE_THICK_STR;
				
				
				case OperatorAttributes.SPACE_VERYTHICK: 
					return SPACE_VERYTHICK_STR;
				
				
				case OperatorAttributes.SPACE_VERYVERYTHICK: 
					return SPACE_VERYVERYTHICK_STR;
				
				
				case OperatorAttributes.SPACE_NONE: 
				default: 
					return "0";
				
			}
		}
		
		/// <summary>
		/// Matching is exact and case-sensitive, so any other text, such as "thin", "1em" or the
		/// "0" that getStringSpace returns, becomes SPACE_NONE. A null string throws.
		/// </summary>
		private int getIntSpace(string space)
		{
			if (space.Equals(SPACE_VERYVERYTHIN_STR))
				return OperatorAttributes.SPACE_VERYVERYTHIN;
			else if (space.Equals(SPACE_VERYTHIN_STR))
				return OperatorAttributes.SPACE_VERYTHIN;
			else if (space.Equals(SPACE_THIN_STR))
				return OperatorAttributes.SPACE_THIN;
			else if (space.Equals(SPACE_MEDIUM_STR))
				return OperatorAttributes.SPACE_MEDIUM;
			else if (space.Equals(SPACE_THICK_STR))
				return OperatorAttributes.SPACE_THICK;
			else if (space.Equals(SPACE_VERYTHICK_STR))
				return OperatorAttributes.SPACE_VERYTHICK;
			else if (space.Equals(SPACE_VERYVERYTHICK_STR))
				return OperatorAttributes.SPACE_VERYVERYTHICK;
			else
				return OperatorAttributes.SPACE_NONE;
		}
		
		public void  setLspace(string lspace)
		{
			this.lspace = getIntSpace(lspace);
		}
		
		public void  setRspace(string rspace)
		{
			this.rspace = getIntSpace(rspace);
		}
		
		/// <summary>
		/// A field of this instance changes only where baseObj and overwrite disagree. For example,
		/// with base lspace 5 and overwrite 3, this.lspace becomes 3. If both are 5, this instance
		/// keeps its own value even when that value differs from 5. A null argument throws.
		/// </summary>
		public void  merge(OperatorAttributes baseObj, OperatorAttributes overwrite)
		{
			if (baseObj.form != overwrite.form)
				form = overwrite.form;
			if (baseObj.accent != overwrite.accent)
				accent = overwrite.accent;
			if (baseObj.fence != overwrite.fence)
				fence = overwrite.fence;
			if (baseObj.largeop != overwrite.largeop)
				largeop = overwrite.largeop;
			if (baseObj.linebreakstyle != overwrite.linebreakstyle)
				linebreakstyle = overwrite.linebreakstyle;
			if (baseObj.moveablelimits != overwrite.moveablelimits)
				moveablelimits = overwrite.moveablelimits;
			if (baseObj.separator != overwrite.separator)
				separator = overwrite.separator;
			if (baseObj.stretchy != overwrite.stretchy)
				stretchy = overwrite.stretchy;
			if (baseObj.symmetric != overwrite.symmetric)
				symmetric = overwrite.symmetric;
			if (baseObj.lspace != overwrite.lspace)
				lspace = overwrite.lspace;
			if (baseObj.rspace != overwrite.rspace)
				rspace = overwrite.rspace;
		}
	}
}
