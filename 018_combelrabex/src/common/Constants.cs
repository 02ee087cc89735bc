// MathML tag names used by the formula boxes when they serialize themselves.
namespace com.belrabex.common {
	public class Constants {
		public const string TAG_MI = "mi";
		public const string TAG_MTABLE = "mtable";
		public const string TAG_MTR = "mtr";
		public const string TAG_MTD = "mtd";
	}
}
