/*
 * Both JSON conversions return null without reading their input.
 */
using System.Resources;

namespace com.belrabex.system
{
    public class JSONUtils
    {

        public static object jsonToObject(string json)
        {

            return null;
        }

        public static object serialize(object objectInstance)
        {
            return null;
        }
    }
}
