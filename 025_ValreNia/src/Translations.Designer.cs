// Strongly typed access to the part's Translations strings (Translations.resx beside this file).
namespace ValreNia
{
    internal class Translations
    {
        private static global::System.Resources.ResourceManager resourceMan;
        private static global::System.Globalization.CultureInfo resourceCulture;
        internal static global::System.Resources.ResourceManager ResourceManager => resourceMan ?? (resourceMan = new global::System.Resources.ResourceManager("ValreNia.Translations", typeof(Translations).Assembly));
        internal static global::System.Globalization.CultureInfo Culture { get => resourceCulture; set => resourceCulture = value; }
        internal static string Connected => ResourceManager.GetString("Connected", resourceCulture);
        internal static string ConnectedX => ResourceManager.GetString("ConnectedX", resourceCulture);
        internal static string Connecting => ResourceManager.GetString("Connecting", resourceCulture);
        internal static string Disconnected => ResourceManager.GetString("Disconnected", resourceCulture);
        internal static string DisconnectedX => ResourceManager.GetString("DisconnectedX", resourceCulture);
        internal static string Disconnecting => ResourceManager.GetString("Disconnecting", resourceCulture);
        internal static string Unknown => ResourceManager.GetString("Unknown", resourceCulture);
    }
}
