/*
 * Names a device font and accepts a character exactly when its code lies within the inclusive
 * range from x0 to x1, ignoring the style.
 */
namespace com.belrabex.editor {
	public class DeviceFont {
		public string name;
		/** margin of chars ranges */
		private int x0;
		private int x1;
		
		public DeviceFont() {}
		
		public static DeviceFont newDeviceFont(string name, int x0, int x1) {
		    DeviceFont a = new DeviceFont();
			a.name = name;
			a.x0 = x0;
			a.x1 = x1;
			return a;
		}
		
		public virtual bool canDisplay(BoxStyleInterface s, int c) {
			return c >= x0 && c <= x1;
		}
	}
}
