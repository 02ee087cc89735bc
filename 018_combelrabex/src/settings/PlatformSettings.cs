using System;

namespace com.belrabex.settings
{

    public class PlatformSettings
    {
        /**
        * Determines if the platform for the editor must parse HTML entities. These settings changes in
        * implementation time
        */
        public static bool PARSE_XML_ENTITIES = false;

        /**
        * Determines if the platform for the editor is C#. These settings changes in implementation time
        */
        public static bool IS_CSHARP = true;

        /**
        * Determines if the platform for the editor is Java.  These settings changes in implementation time
        */
        public static bool IS_JAVA = false;

        /**
        * Determines if the platform for the editor is Javascript. These settings changes in implementation time
        */
        public static bool IS_JAVASCRIPT = false;

        /// <summary>
        /// True for any NT kernel with major version 5. That covers Windows 2000 and Server 2003 as
        /// well as XP's 5.1.
        /// </summary>
        public static bool isWinXP()
        {

            // Windows XP reports as OS #5.x
            OperatingSystem os = Environment.OSVersion;
            Version ver = os.Version;
            if (os.Platform == PlatformID.Win32NT && ver.Major == 5)
            {
                return true;
            }
            return false;
        }
    }
}
